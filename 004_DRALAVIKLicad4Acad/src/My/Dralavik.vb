' Persists the plug-in's AutoCAD settings as XML. A per-user file under the roaming
' application-data folder holds the options the user can change. A shared file found next to the
' assembly holds system-wide values such as the database name. The two plain classes are the
' serialized shapes, and LicadAcadPlugInSettings keeps one shared instance of each and exposes
' their values through shared properties. Initialize loads both files, callers then read or change
' the properties, and saveUserSettings writes the user instance back. Property setters change only
' memory, so changes are lost unless saveUserSettings runs afterwards.
Imports Dralavik
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Windows.Forms

Namespace My

    ''' <summary>
    ''' Serialized shape of the per-user file. XmlSerializer writes and reads each public read/write
    ''' property as an element named after it, so a new setting needs a field with its default and a
    ''' public property here, plus a forwarding property on LicadAcadPlugInSettings.
    ''' </summary>
    Public Class ClsLicad4AcadUserXmlConfig
#Region "variablen"
        ''' <summary>
        ''' These initial values are the defaults for a fresh user file and for any element missing
        ''' from an existing file. Deserialization starts from a new instance and only overwrites
        ''' the properties present in the XML.
        ''' </summary>
        Private m_ChangeToModelSpace As Boolean = False
        ''' <summary>
        ''' Both paths start as the current user's temp folder until other folders are set.
        ''' </summary>
        Private m_CurrL3Dpath As String = System.IO.Path.GetTempPath()
        Private m_ExportPath As String = System.IO.Path.GetTempPath()
        Private m_HangermarkFontHeight As Integer = 122
        Private m_HangermarkVisible As Boolean = False
        ''' <summary>
        ''' Layer "0" exists in every AutoCAD drawing, so these defaults name a layer that can
        ''' always be found.
        ''' </summary>
        Private m_Layer_Hangermark As String = "0"
        Private m_Layer_Support As String = "0"
        Private m_LoggingEnabled As Boolean = False
        ''' <summary>
        ''' PartAsBlock is the only flag that defaults to True; every other Boolean setting starts
        ''' False.
        ''' </summary>
        Private m_PartAsBlock As Boolean = True
        Private m_Show_Hangermark As Boolean = False
        Private m_SkipOverrideDialog As Boolean = False
        Private m_ZoomToSupport As Boolean = False
#End Region

#Region "properties"

        Public Property ChangeToModelSpace() As Boolean
            Get
                Return m_ChangeToModelSpace
            End Get
            Set(value As Boolean)
                m_ChangeToModelSpace = value
            End Set
        End Property

        Public Property CurrL3Dpath() As String
            Get
                Return m_CurrL3Dpath
            End Get
            Set(value As String)
                m_CurrL3Dpath = value
            End Set
        End Property

        Public Property ExportPath() As String
            Get
                Return m_ExportPath
            End Get
            Set(value As String)
                m_ExportPath = value
            End Set
        End Property

        Public Property HangermarkFontHeight() As Integer
            Get
                Return m_HangermarkFontHeight
            End Get
            Set(value As Integer)
                m_HangermarkFontHeight = value
            End Set
        End Property

        Public Property HangermarkVisible() As Boolean
            Get
                Return m_HangermarkVisible
            End Get
            Set(value As Boolean)
                m_HangermarkVisible = value
            End Set
        End Property

        Public Property Layer_Hangermark() As String
            Get
                Return m_Layer_Hangermark
            End Get
            Set(value As String)
                m_Layer_Hangermark = value
            End Set
        End Property

        Public Property Layer_Support() As String
            Get
                Return m_Layer_Support
            End Get
            Set(value As String)
                m_Layer_Support = value
            End Set
        End Property

        Public Property LoggingEnabled() As Boolean
            Get
                Return m_LoggingEnabled
            End Get
            Set(value As Boolean)
                m_LoggingEnabled = value
            End Set
        End Property

        Public Property PartAsBlock() As Boolean
            Get
                Return m_PartAsBlock
            End Get
            Set(value As Boolean)
                m_PartAsBlock = value
            End Set
        End Property

        Public Property Show_Hangermark() As Boolean
            Get
                Return m_Show_Hangermark
            End Get
            Set(value As Boolean)
                m_Show_Hangermark = value
            End Set
        End Property

        Public Property SkipOverrideDialog() As Boolean
            Get
                Return m_SkipOverrideDialog
            End Get
            Set(value As Boolean)
                m_SkipOverrideDialog = value
            End Set
        End Property

        Public Property ZoomToSupport() As Boolean
            Get
                Return m_ZoomToSupport
            End Get
            Set(value As Boolean)
                m_ZoomToSupport = value
            End Set
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Teil der bereitgestellten Settings ist Systemweit,
    ''' Teil veränderbar durch Nutzereinstellungen
    ''' </summary>
    Public Class ClsLicad4AcadGlobalXmlConfig
#Region "variables"
        ''' <summary>
        ''' The name stays empty when no shared file is found or when the file has no DatabaseName
        ''' element.
        ''' </summary>
        Private m_DatabaseName As String = ""
#End Region

#Region "properties"

        Public Property DatabaseName() As String
            Get
                Return m_DatabaseName
            End Get
            Set(value As String)
                m_DatabaseName = value
            End Set
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Shared facade over both configurations. Every property forwards to m_UserConfig except
    ''' DatabaseName, which reads m_GlobalConfig.
    ''' </summary>
    Public Class LicadAcadPlugInSettings

#Region "variables"
        ''' <summary>
        ''' Example: for an assembly loaded from Foo.dll, the user file is &lt;roaming
        ''' AppData&gt;\...\AutoCAD plugins\Foo\LICAD3Dplugin.xml. Assemblies with different file
        ''' names therefore keep separate user settings.
        ''' </summary>
        Private Shared m_UserConfigFile As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DRALAVIK", "AutoCAD plugins",
            System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location), "LICAD3Dplugin.xml")
        ''' <summary>
        ''' Created with defaults when the type loads, so the properties work before Initialize. The
        ''' load methods replace the whole instance rather than editing it.
        ''' </summary>
        Private Shared m_UserConfig As New ClsLicad4AcadUserXmlConfig
        Private Shared m_GlobalConfig As New ClsLicad4AcadGlobalXmlConfig
#End Region

#Region "subroutines"

        ''' <summary>
        ''' Writes the current in-memory user settings to m_UserConfigFile, replacing its contents.
        ''' Each failure is logged and shown rather than thrown to the caller.
        ''' </summary>
        Public Shared Sub saveUserSettings()
            Try
                ' If the directory doesn't exist, create it    
                If (Directory.Exists(System.IO.Path.GetDirectoryName(m_UserConfigFile)) = False) Then
                    Directory.CreateDirectory(System.IO.Path.GetDirectoryName(m_UserConfigFile))
                End If
            Catch ex As System.Exception
                ' A failure here is reported but does not stop the method. The write below is
                ' still tried and reports its own error if the folder is missing.
                LogAndPrint(ex)
                ShowExceptionMessage(My.Resources.CanTCreateDirectoryForUserSettingsFile, ex)
            End Try
            Try
                Dim userXmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(ClsLicad4AcadUserXmlConfig))

                ' The file is created or overwritten. A UTF8Encoding built with no arguments emits
                ' no byte-order mark.
                Dim userWriter As New System.Xml.XmlTextWriter(m_UserConfigFile, New System.Text.UTF8Encoding)
                userWriter.Formatting = System.Xml.Formatting.Indented
                ' Each nesting level is indented by one tab.
                userWriter.Indentation = 1
                userWriter.IndentChar = ControlChars.Tab
                userXmlSerializer.Serialize(userWriter, m_UserConfig)
                userWriter.Close()
            Catch ex As System.Exception
                LogAndPrint(ex)
                ShowExceptionMessage(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Folder that holds the plug-in assembly. It is the start of the shared-file search and
        ''' the base for a relative database name.
        ''' </summary>
        Public Shared ReadOnly Property AssemblyDirectory() As String
            Get
                Dim codeBase As String = System.Reflection.Assembly.GetExecutingAssembly().CodeBase
                Dim uri As New UriBuilder(codeBase)
                Return Path.GetDirectoryName(System.Uri.UnescapeDataString(uri.Path))
            End Get
        End Property

        ''' <summary>
        ''' Searches three places in order: the assembly folder, its parent, then a Config subfolder
        ''' of the parent. The first existing LICAD3Dplugin.xml is used.
        ''' </summary>
        Public Shared Sub LoadGlobalSettings()
            'config stand in config directory
            Dim acadPlugInConfigFile = System.IO.Path.Combine(AssemblyDirectory, "LICAD3Dplugin.xml")
            If (IO.File.Exists(acadPlugInConfigFile) = False) Then
                ' Example: with the assembly in C:\App\Bin, the candidates are
                ' C:\App\Bin\LICAD3Dplugin.xml, then C:\App\LICAD3Dplugin.xml, then
                ' C:\App\Config\LICAD3Dplugin.xml.
                Dim basedir = System.IO.Directory.GetParent(LicadAcadPlugInSettings.AssemblyDirectory).FullName
                acadPlugInConfigFile = System.IO.Path.Combine(basedir, "LICAD3Dplugin.xml")
                ' fallback for testing
                If (IO.File.Exists(acadPlugInConfigFile) = False) Then
                    acadPlugInConfigFile = System.IO.Path.Combine(basedir, "Config", "LICAD3Dplugin.xml")
                End If
            End If
            If (System.IO.File.Exists(acadPlugInConfigFile)) Then
                ' If reading or deserializing throws, the error is shown and m_GlobalConfig
                ' keeps whatever value it had before.
                Try
                    Dim globalXmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(ClsLicad4AcadGlobalXmlConfig))
                    Dim globalFS As New FileStream(acadPlugInConfigFile, FileMode.Open, FileAccess.Read)
                    Dim globalReader As New System.Xml.XmlTextReader(globalFS)
                    ' With no resolver, the reader does not fetch external DTDs or entities
                    ' referenced by the file.
                    globalReader.XmlResolver = Nothing
                    m_GlobalConfig = CType(globalXmlSerializer.Deserialize(globalReader), ClsLicad4AcadGlobalXmlConfig)
                    globalReader.Close()
                Catch ex As System.Exception
                    LogAndPrint(ex)
                    ShowExceptionMessage(ex)
                End Try
            Else
                ' The notice goes to the command line of the active drawing. The defaults then
                ' replace any earlier global settings.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(My.Resources.CommonConfigurationFileDoesnTExistUsingDef)
                m_GlobalConfig = New ClsLicad4AcadGlobalXmlConfig()
            End If
        End Sub

        ''' <summary>
        ''' A missing user file is replaced by defaults, which are written at once so the file
        ''' exists on the next start. A file that exists but cannot be read is reported, and
        ''' m_UserConfig is left unchanged.
        ''' </summary>
        Public Shared Sub LoadUserSettings()
            If (System.IO.File.Exists(m_UserConfigFile)) Then
                Try
                    Dim userXmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(ClsLicad4AcadUserXmlConfig))
                    Dim userFS As New FileStream(m_UserConfigFile, FileMode.Open)
                    Dim userReader As New System.Xml.XmlTextReader(userFS)
                    userReader.XmlResolver = Nothing
                    ' Deserialize returns a fresh object that replaces m_UserConfig wholesale, so
                    ' references held to the old instance no longer reflect the settings.
                    m_UserConfig = CType(userXmlSerializer.Deserialize(userReader), ClsLicad4AcadUserXmlConfig)
                    userReader.Close()
                Catch ex As System.Exception
                    LogAndPrint(ex)
                    ShowExceptionMessage(ex)
                End Try
            Else
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(My.Resources.UserConfigurationFileDoesnTExistUsingDefau)
                m_UserConfig = New ClsLicad4AcadUserXmlConfig()
                saveUserSettings()
            End If
        End Sub

        ''' <summary>
        ''' Must run before the properties reflect the files. Calling it again reloads both files
        ''' and discards unsaved in-memory user changes whenever the user file reads successfully.
        ''' </summary>
        Public Shared Sub Initialize()

            LoadGlobalSettings()
            LoadUserSettings()
        End Sub

#End Region

#Region "properties"

        ''' <summary>
        ''' Properties in this region forward straight to the current m_UserConfig instance. A value
        ''' set before Initialize is lost when loading replaces that instance.
        ''' </summary>
        Public Shared Property ChangeToModelSpace() As Boolean
            Get
                Return m_UserConfig.ChangeToModelSpace
            End Get
            Set(value As Boolean)
                m_UserConfig.ChangeToModelSpace = value
            End Set
        End Property

        Public Shared Property CurrL3Dpath() As String
            Get
                Return m_UserConfig.CurrL3Dpath
            End Get
            Set(value As String)
                m_UserConfig.CurrL3Dpath = value
            End Set
        End Property

        ''' <summary>
        ''' Resolves the configured database location against the install layout. It is read-only
        ''' because this class never writes the shared file.
        ''' </summary>
        Public Shared ReadOnly Property DatabaseName() As String
            Get
                ' Example: with the assembly in C:\App\Bin and a configured name of
                ' ..\Data\parts.db, the parent C:\App is combined with Data\parts.db to give
                ' C:\App\Data\parts.db. A name without ..\ is returned as written, so an empty
                ' name stays empty.
                If (m_GlobalConfig.DatabaseName.Contains("..\")) Then
                    Return Path.Combine(Directory.GetParent(AssemblyDirectory).FullName, m_GlobalConfig.DatabaseName.Replace("..\", ""))
                Else
                    Return m_GlobalConfig.DatabaseName
                End If
            End Get
        End Property

        Public Shared Property ExportPath() As String
            Get
                Return m_UserConfig.ExportPath
            End Get
            Set(value As String)
                m_UserConfig.ExportPath = value
            End Set
        End Property

        ''' <summary>
        ''' The font height is stored as a whole number and passed through unchanged; no range is
        ''' enforced here.
        ''' </summary>
        Public Shared Property HangermarkFontHeight() As Integer
            Get
                Return m_UserConfig.HangermarkFontHeight
            End Get
            Set(value As Integer)
                m_UserConfig.HangermarkFontHeight = value
            End Set
        End Property

        Public Shared Property HangermarkVisible() As Boolean
            Get
                Return m_UserConfig.HangermarkVisible
            End Get
            Set(value As Boolean)
                m_UserConfig.HangermarkVisible = value
            End Set
        End Property

        Public Shared Property Layer_Hangermark() As String
            Get
                Return m_UserConfig.Layer_Hangermark
            End Get
            Set(value As String)
                m_UserConfig.Layer_Hangermark = value
            End Set
        End Property

        Public Shared Property Layer_Support() As String
            Get
                Return m_UserConfig.Layer_Support
            End Get
            Set(value As String)
                m_UserConfig.Layer_Support = value
            End Set
        End Property

        ''' <summary>
        ''' LoggingEnabled is only stored here. This class does not check it before calling
        ''' LogAndPrint.
        ''' </summary>
        Public Shared Property LoggingEnabled() As Boolean
            Get
                Return m_UserConfig.LoggingEnabled
            End Get
            Set(value As Boolean)
                m_UserConfig.LoggingEnabled = value
            End Set
        End Property

        Public Shared Property PartAsBlock() As Boolean
            Get
                Return m_UserConfig.PartAsBlock
            End Get
            Set(value As Boolean)
                m_UserConfig.PartAsBlock = value
            End Set
        End Property

        Public Shared Property Show_Hangermark() As Boolean
            Get
                Return m_UserConfig.Show_Hangermark
            End Get
            Set(value As Boolean)
                m_UserConfig.Show_Hangermark = value
            End Set
        End Property

        Public Shared Property SkipOverrideDialog() As Boolean
            Get
                Return m_UserConfig.SkipOverrideDialog
            End Get
            Set(value As Boolean)
                m_UserConfig.SkipOverrideDialog = value
            End Set
        End Property

        Public Shared Property ZoomToSupport() As Boolean
            Get
                Return m_UserConfig.ZoomToSupport
            End Get
            Set(value As Boolean)
                m_UserConfig.ZoomToSupport = value
            End Set
        End Property
#End Region

    End Class

End Namespace
