' Turns a DRALAVIK part number into a finished 3D solid and lets the user drag it into place.
' CreateLipart picks a type-specific builder from the number's suffix or its first two characters.
' It then puts the result on the configured support layer and scales it by the factor MM2AcadUnits
' returns for the active drawing. An unknown prefix raises ELiPart. DralavikPartJig takes that
' solid, shifts it to a start point and, as the cursor moves, translates it by the difference
' between successive sampled points, so callers read GetEntity and GetPosition once the drag ends.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Reflection
Imports AC = Autodesk.AutoCAD.ApplicationServices.Core.Application

Friend Module LiPart

    Public Function CreateLipart(ByVal strLiArtikel As String) As Solid3d
        Dim mSolid As Solid3d = Nothing
        ' Only the first two characters pick the builder, so "1234..." routes on "12". A string
        ' shorter than two characters gives a shorter key, which matches no branch and falls
        ' through to the final Else.
        Dim strLiType As String = Mid(strLiArtikel, 1, 2)

        ' The "-IP" suffix is tested before any prefix, so it wins: "12ABC-IP" goes to
        ' LiType42.Li__IP, not to the type 12 builder.
        If Right(strLiArtikel, 3) = "-IP" Then
            mSolid = LiType42.Li__IP(strLiArtikel)   ' Internal Part
        ElseIf strLiType = "3L" Then
            mSolid = LiType36.Li_3L(strLiArtikel)
        ElseIf strLiType = "11" Then
            ' For types 11, 12 to 14, 25, 27 and 71, the global insertPartManual flag selects the
            ' m-suffixed builder instead of the plain one. Every other type ignores the flag.
            If GlobalVars.insertPartManual Then
                mSolid = LiType11.Li11m(strLiArtikel)
            Else
                mSolid = LiType11.Li11(strLiArtikel)
            End If
        ElseIf strLiType = "12" Or strLiType = "13" Or strLiType = "14" Then
            If GlobalVars.insertPartManual Then
                mSolid = LiType12.Li12m(strLiArtikel)
            Else
                mSolid = LiType12.Li12(strLiArtikel)
            End If
        ElseIf strLiType = "16" Then
            mSolid = LiType16.Li16(strLiArtikel)
        ElseIf strLiType = "18" Then
            mSolid = LiType18.Li18(strLiArtikel)
        ElseIf strLiType = "19" Then
            mSolid = LiType19.Li19(strLiArtikel)
        ElseIf strLiType = "20" Then
            mSolid = LiType20.Li20(strLiArtikel)
        ElseIf strLiType = "21" Then
            mSolid = LiType21.Li21(strLiArtikel)
        ElseIf strLiType = "22" Then
            mSolid = LiType22.Li22(strLiArtikel)
        ElseIf strLiType = "25" Then
            If GlobalVars.insertPartManual Then
                mSolid = LiType25.Li25m(strLiArtikel)
            Else
                mSolid = LiType25.Li25(strLiArtikel)
            End If
        ElseIf strLiType = "26" Then
            mSolid = LiType26.Li26(strLiArtikel)
        ElseIf strLiType = "27" Then
            If GlobalVars.insertPartManual Then
                mSolid = LiType27.Li27m(strLiArtikel)
            Else
                mSolid = LiType27.Li27(strLiArtikel)
            End If
        ElseIf strLiType = "28" Then
            mSolid = LiType28.Li28(strLiArtikel)
        ElseIf strLiType = "29" Then
            mSolid = LiType29.Li29(strLiArtikel)
        ElseIf strLiType = "30" Then
            mSolid = LiType30.Li30(strLiArtikel)
        ElseIf strLiType = "32" Then
            mSolid = LiType32.Li32(strLiArtikel)
        ElseIf strLiType = "33" Then
            mSolid = LiType33.Li33(strLiArtikel)
        ElseIf strLiType = "34" Then
            mSolid = LiType34.Li34(strLiArtikel)
        ElseIf strLiType = "35" Then
            mSolid = LiType35.Li35(strLiArtikel)
        ElseIf strLiType = "36" Then
            mSolid = LiType36.Li36(strLiArtikel)
        ElseIf strLiType = "37" Then
            mSolid = LiType37.Li37(strLiArtikel)
        ElseIf strLiType = "39" Then
            mSolid = LiType39.Li39(strLiArtikel)
        ElseIf strLiType = "40" Then
            mSolid = LiType40.Li40(strLiArtikel)
        ElseIf strLiType = "41" Then
            mSolid = LiType41.Li41(strLiArtikel)
        ElseIf strLiType = "42" Then
            mSolid = LiType42.Li42(strLiArtikel)
        ElseIf strLiType = "43" Then
            mSolid = LiType43.Li43(strLiArtikel)
        ElseIf strLiType = "44" Then
            mSolid = LiType44.Li44(strLiArtikel)
        ElseIf strLiType = "45" Then
            mSolid = LiType45.Li45(strLiArtikel)
        ElseIf strLiType = "46" Then
            mSolid = LiType46.Li46(strLiArtikel)
        ElseIf strLiType = "48" Then
            mSolid = LiType48.Li48(strLiArtikel)
        ElseIf strLiType = "49" Then
            mSolid = LiType49.Li49(strLiArtikel)
        ElseIf strLiType = "51" Then
            mSolid = LiType51.Li51(strLiArtikel)
        ElseIf strLiType = "52" Then
            mSolid = LiType52.Li52(strLiArtikel)
        ElseIf strLiType = "53" Then
            mSolid = LiType53.Li53(strLiArtikel)
        ElseIf strLiType = "54" Then
            mSolid = LiType54.Li54(strLiArtikel)
        ElseIf strLiType = "56" Then
            mSolid = LiType56.Li56(strLiArtikel)
        ElseIf strLiType = "57" Then
            mSolid = LiType57.Li57(strLiArtikel)
        ElseIf strLiType = "58" Then
            mSolid = LiType58.Li58(strLiArtikel)
        ElseIf strLiType = "60" Then
            mSolid = LiType60.Li60(strLiArtikel)
        ElseIf strLiType = "61" Then
            mSolid = LiType61.Li61(strLiArtikel)
        ElseIf strLiType = "62" Then
            mSolid = LiType62.Li62(strLiArtikel)
        ElseIf strLiType = "63" Then
            mSolid = LiType63.Li63(strLiArtikel)
        ElseIf strLiType = "64" Then
            mSolid = LiType64.Li64(strLiArtikel)
        ElseIf strLiType = "65" Or strLiType = "66" Or strLiType = "67" Then
            mSolid = LiType65.Li65(strLiArtikel)
        ElseIf strLiType = "70" Then
            mSolid = LiType70.Li70(strLiArtikel)
        ElseIf strLiType = "71" Then
            If GlobalVars.insertPartManual Then
                mSolid = LiType71.Li71m(strLiArtikel)
            Else
                mSolid = LiType71.Li71(strLiArtikel)
            End If
        ElseIf strLiType = "72" Then
            mSolid = LiType72.Li72(strLiArtikel)
        ElseIf strLiType = "73" Then
            mSolid = LiType73.Li73(strLiArtikel)
        ElseIf strLiType = "74" Then
            mSolid = LiType74.Li74(strLiArtikel)
        ElseIf strLiType = "75" Then
            mSolid = LiType75.Li75(strLiArtikel)
        ElseIf strLiType = "76" Then
            mSolid = LiType76.Li76(strLiArtikel)
        ElseIf strLiType = "77" Then
            mSolid = LiType77.Li77(strLiArtikel)
        ElseIf strLiType = "78" Then
            mSolid = LiType78.Li78(strLiArtikel)
        ElseIf strLiType = "79" Then
            mSolid = LiType79.Li79(strLiArtikel)
        Else
            ' Unlisted prefixes, such as "38" or "47", leave the result empty and end in the
            ' exception below.
            mSolid = Nothing
        End If

        If Not mSolid Is Nothing Then
            ' An empty layer setting leaves the solid on whatever layer the builder gave it.
            If My.LicadAcadPlugInSettings.Layer_Support <> "" Then
                mSolid.Layer = My.LicadAcadPlugInSettings.Layer_Support
            End If

            ' Scaling is about the origin, so it has to happen after building and before any move,
            ' otherwise the displacement would be scaled too. For example, a factor of 0.001 turns
            ' a 50-unit edge into 0.05 and moves a point at (100,0,0) to (0.1,0,0).
            Dim sMMtoA As Double = UnitConverter.MM2AcadUnits(AC.DocumentManager.MdiActiveDocument.Database)
            mSolid.TransformBy(Matrix3d.Scaling(sMMtoA, Point3d.Origin))
        Else
            ' The method name goes into the message so the text names the place where no geometry
            ' was produced.
            Dim strProcedure As String = MethodBase.GetCurrentMethod().Name
            Throw New ELiPart(String.Format(My.Resources.Resources.FunctionX0NoGeometryCreatedForPartNX1, strProcedure, strLiArtikel))
        End If

        Return mSolid
    End Function

    ''' <summary>
    ''' Message always returns the fixed text "ELiPart". The formatted detail survives only in fMsg,
    ''' which ToString returns, so handlers that want the part number must call ToString.
    ''' </summary>
    Public Class ELiPart
        Inherits Exception

        Private fMsg As String
        Public Sub New(ByVal ErrMsg As String)
            MyBase.New(ErrMsg)
            fMsg = ErrMsg
        End Sub
        Public Overrides ReadOnly Property Message As String
            Get
                Return "ELiPart"
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return fMsg
        End Function
    End Class


End Module


''' <summary>
''' Drags a built solid with the cursor. mPosition is the latest sampled point and mlastPos is the
''' point the entity currently sits at, so Update can move the entity by their difference instead of
''' rebuilding it.
''' </summary>
Public NotInheritable Class DralavikPartJig
    Inherits EntityJig
    Private mPosition As Point3d
    Private mlastPos As Point3d
    Private mPartNo As String

    ''' <summary>
    ''' Expects the solid to be built around the origin: displacing it by Position's coordinates
    ''' moves the origin onto Position, so Position (100,50,0) shifts every vertex by (100,50,0).
    ''' mlastPos starts equal to mPosition, so Update does nothing until the cursor moves.
    ''' </summary>
    Public Sub New(ByVal part As Solid3d, ByVal PartNo As String, ByVal Position As Point3d)
        MyBase.New(CType(part, Entity))
        mPosition = Position
        mPartNo = PartNo
        mlastPos = mPosition
        ' Initial moving of the part entity to the given point of
        'initial cursor reading
        Dim mat As Matrix3d = Matrix3d.Displacement(New Vector3d(Position.X, Position.Y, Position.Z))
        DirectCast(Entity, Solid3d).TransformBy(mat)
    End Sub

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim PointOptions As New JigPromptPointOptions
        PointOptions.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NoZeroResponseAccepted Or UserInputControls.NoNegativeResponseAccepted
        PointOptions.Message = String.Format(My.Resources.Resources.X0PlaceDRALAVIKPartX1, vbCrLf, mPartNo)
        Dim PosResult As PromptPointResult = prompts.AcquirePoint(PointOptions)
        ' Only Cancel ends the jig here; any other status takes PosResult.Value as the new point.
        If PosResult.Status = PromptStatus.Cancel Then
            Return SamplerStatus.Cancel
        End If

        Dim newPos As Point3d = PosResult.Value
        ' An unchanged point returns NoChange, which avoids a redraw. Otherwise the old target
        ' becomes the spot the entity is taken to sit at: with mPosition (10,0,0) and the cursor
        ' at (15,2,0), mlastPos becomes (10,0,0) and mPosition becomes (15,2,0).
        If newPos <> mPosition Then
            ' Do get here : How can I ensure that newPos <> mPostion without
            ' doing any jigging!?  mPosition should always remain the last
            ' ACCEPTED point, therefore this check works.
            mlastPos = mPosition
            mPosition = newPos
            Return SamplerStatus.OK
        End If

        Return SamplerStatus.NoChange
    End Function

    Protected Overrides Function Update() As Boolean
        ' We may get Update called just after the last POINTER SamplerStatus, 
        ' but prior to having the user click the mouse -- and at an unchanged
        ' position.  Be sure *not* to return false if this happens, or we will
        ' prematurely bomb out of the jig...

        If mlastPos <> mPosition Then
            Try
                Dim smbl As Solid3d = DirectCast(Entity, Solid3d)

                'Move the object incrementally from previous point to next point
                Dim incrVector As Vector3d = New Vector3d((mPosition.X - mlastPos.X), (mPosition.Y - mlastPos.Y), (mPosition.Z - mlastPos.Z))
                Dim tolerance As Double = (mlastPos.GetVectorTo(mPosition) - incrVector).Length
                ' The move is the incremental vector, so going from (10,0,0) to (15,2,0) moves the
                ' solid by (5,2,0). Setting mlastPos afterwards keeps the next call from applying
                ' the same offset again.
                Dim mat As Matrix3d = Matrix3d.Displacement(incrVector)
                smbl.TransformBy(mat)
                mlastPos = mPosition
            Catch
                ' Returns false because it thinks it is complete.
                Return False
            End Try
        End If

        ' Returning True keeps the jig running even when nothing moved.
        Return True
    End Function

    ''' <summary>
    ''' Returns the jigged solid, already translated to the last sampled point, which GetPosition
    ''' reports.
    ''' </summary>
    Public Function GetEntity() As Entity
        Return Entity
    End Function

    Public Function GetPosition() As Point3d
        Return mPosition
    End Function
End Class
