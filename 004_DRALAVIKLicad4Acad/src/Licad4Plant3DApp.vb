''' <summary>
''' Everything except the reported target version is inherited from the base class.
''' </summary>
Public Class Licad4Plant3DApp
    Inherits CustomClass_Licad4AcadAppExt

    ' Normally you should use the commandline on your own later version AutoCAD to test the new features. 
    ' But for some times you can use a AutoCAD 2018 from the test VM
    '  Note: autoCAD2018 can be installed, but needs the update patch
    Private Const Compiled4AcadMajorVersion As Integer = 21  '21 sind Autocad2018-2021, 19 fuer Autocad 2016

    ''' <summary>
    ''' Do not change this. If Autocad 2018 is active it has to be 21, which is the value of the autocad cad internal version 
    ''' </summary>

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The host compares this against the running CAD major version and loads this build only when
    ''' they match.
    ''' </summary>
    Public Overrides ReadOnly Property AssembyCompiled4AcadMajorVersion As Integer
        Get
            Return Licad4Plant3DApp.Compiled4AcadMajorVersion
        End Get
    End Property


End Class
