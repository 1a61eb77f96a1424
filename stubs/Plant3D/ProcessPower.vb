' Stand-in for the Plant 3D host's .NET API: namespaces Autodesk.ProcessPower.* (the open project, whether the
' current drawing belongs to it, pipes and supports). Only what the plug-in calls. The host program (AcadHost)
' opens a project, adds drawings to it, routes pipes and turns support blocks into supports (its commands PLANTPROJECT,
' PLANTDWG, PIPE, PLANTSUPPORT).
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal

<Assembly: InternalsVisibleTo("AcadHost")>

Namespace Autodesk.ProcessPower.ProjectManager

    ''' <summary>A Plant project: its folder and the drawings that belong to it.</summary>
    Public Class PlantProject
        Friend ReadOnly Property Folder As String
        Friend ReadOnly Property Drawings As New List(Of Database)
        Friend Sub New(folder As String)
            Me.Folder = folder
        End Sub
    End Class

    Public Enum DwgProject
        kOk = 0
        kNotInCurrentProject = 1
    End Enum

    Public NotInheritable Class PnPProjectUtils
        Private Sub New()
        End Sub
        ''' <summary>kOk when a project is open and the current drawing belongs to it. The arguments are left as given.</summary>
        Public Shared Function DoesCurrentDwgBelongtoCurrentProject(ByRef sProjectPartName As String, ByRef sOtherProject As String) As DwgProject
            Dim p As PlantProject = PlantInstance.PlantApplication.CurrentProject
            Dim doc = AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Return If(p IsNot Nothing AndAlso doc IsNot Nothing AndAlso p.Drawings.Contains(doc.Database), DwgProject.kOk, DwgProject.kNotInCurrentProject)
        End Function
    End Class

End Namespace

Namespace Autodesk.ProcessPower.PlantInstance

    Public NotInheritable Class PlantApplication
        Private Sub New()
        End Sub
        Private Shared s_Project As ProjectManager.PlantProject
        ''' <summary>The open project (Nothing when none is open); the host program opens one.</summary>
        Public Shared Property CurrentProject As ProjectManager.PlantProject
            Get
                Return s_Project
            End Get
            Friend Set(value As ProjectManager.PlantProject)
                s_Project = value
            End Set
        End Property
    End Class

End Namespace

Namespace Autodesk.ProcessPower.PnP3dObjects

    ''' <summary>A Plant 3D part: an entity of the drawing.</summary>
    Public MustInherit Class Part
        Inherits Entity
    End Class

    ''' <summary>A straight pipe from StartPoint to EndPoint, as the host routes it.</summary>
    Public Class Pipe
        Inherits Part
        Public ReadOnly Property StartPoint As Point3d
        Public ReadOnly Property EndPoint As Point3d
        Public ReadOnly Property OuterDiameter As Double
        Friend Sub New(startPoint As Point3d, endPoint As Point3d, outerDiameter As Double)
            Me.StartPoint = startPoint : Me.EndPoint = endPoint : Me.OuterDiameter = outerDiameter
        End Sub
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim e As New Extents3d(StartPoint, StartPoint)
                e.AddPoint(EndPoint)
                Return e
            End Get
        End Property
    End Class

    ''' <summary>A pipe support of a support class (this or a derived type); its symbol is a block definition whose xdata
    ''' the plug-in reads. The host program makes one from a support block (PLANTSUPPORT).</summary>
    Public Class Support
        Inherits Part
        Private m_SymbolId As ObjectId
        ''' <summary>Its place: the transform of the block reference it was made from.</summary>
        Friend Property Transform As Matrix3d = Matrix3d.Identity
        Public Property SymbolId As ObjectId
            Get
                Return m_SymbolId
            End Get
            Friend Set(value As ObjectId)
                m_SymbolId = value
            End Set
        End Property
        Friend Overrides Function ListText() As String
            Dim symbol As BlockTableRecord = TryCast(SymbolId.Target, BlockTableRecord)
            Return "  symbol=" & If(symbol Is Nothing, "", symbol.Name) & "  position=" & HostLink.Pt(Point3d.Origin.TransformBy(Transform))
        End Function
    End Class

    Public Class Connection
        Public ReadOnly Property ObjectId1 As ObjectId
        Public ReadOnly Property ObjectId2 As ObjectId
        Friend Sub New(id1 As ObjectId, id2 As ObjectId)
            ObjectId1 = id1 : ObjectId2 = id2
        End Sub
    End Class

    Public Class ConnectionCollection
        Inherits ObjectModel.Collection(Of Connection)
    End Class

    ''' <summary>Parts joined to each other: a support and the pipe it was placed on (PLANTSUPPORT).</summary>
    Public Class ConnectionManager
        Friend Shared ReadOnly Connections As New List(Of Connection)
        Public Function GetConnections(id As ObjectId) As ConnectionCollection
            Dim found As New ConnectionCollection()
            For Each c In Connections.Where(Function(x) x.ObjectId1 = id OrElse x.ObjectId2 = id)
                found.Add(c)
            Next
            Return found
        End Function
    End Class

End Namespace
