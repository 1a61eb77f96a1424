' Builds the solid for a type 40 article from its dimension record. Two upright cylinders of size
' D2 are placed beside the pipe, at y offsets scaled by posneg(0) and posneg(1), and united. A
' shape from Draw3Dobjects.PlaRob is then united below them, and the result is tagged with article
' xdata. The module-level values LiRohrDM and LiEMass drive every coordinate. They are overwritten
' from the record only when insertPartManual is set; otherwise their current values are used as
' they are.
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Module LiType40

#Region "Li 40"

    ''' <summary>
    ''' draw a type 40 device
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li40(strLiArtikel As String) As Solid3d

        Dim li()                    As TypeDefs.Vector  'Punkte für das Viereck
        Dim objSol             As Solid3d          'Pipe objects
        Dim objHlp             As Solid3d
        Dim typeData                As TypeStructs.TYPE40

        ReDim li(9 + 6)
        objSol = Nothing
        objHlp = Nothing

        '-----------------------------------------------------------------------------------------

        ' use the overload returning a structure
        typeData = DimDataDb.LiDB_GetType40(strLiArtikel)
        '
        If insertPartManual Then
            ' Manual insertion takes the pipe size from the record's DA and puts the E-Mass half
            ' of it below zero, so the solid is built between z = -LiEMass and 0 and shifted back
            ' at the end.
            LiRohrDM = typeData.DA
            LiEMass = -LiRohrDM / 2
        End If

        '                ____     
        '                   |
        '                ___|___
        '                   |
        '============================================================

        For i = 0 To 1
            With li(0)
                .x = 0
                ' The y offset is half of pipe size plus D2, scaled by posneg(i); for example,
                ' LiRohrDM 200 and D2 20 give a magnitude of 110.
                .y = posneg(i) * (LiRohrDM + typeData.D2) / 2
                .z = -LiEMass
            End With
            li(1) = li(0)
            li(1).z = 0


            ' Draw at origin
            If objSol Is Nothing Then
                objSol = Draw3Dobjects.PlaZyl(li(0), li(1), typeData.D2)
            Else
                objHlp = Draw3Dobjects.PlaZyl(li(0), li(1), typeData.D2)
                objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
                objHlp.Dispose()
            End If

        Next

        '____________________________________________
        '                   |
        '                ___|___
        '                   |
        '                   |


        li(0).x = 0
        li(0).y = -LiRohrDM / 2
        li(0).z = -LiEMass

        li(1) = li(0)
        ' li(0) and li(1) span D2 in y below the pipe edge, and li(2) sits at their middle y and
        ' D2/2 out in x; LiRohrDM 200 and D2 20 give y = -100 and -120, and li(2) = (10, -110).
        li(1).y = li(0).y - typeData.D2

        li(2).x = typeData.D2 / 2
        li(2).y = -(LiRohrDM + typeData.D2) / 2
        li(2).z = -LiEMass

        li(3).x = 0
        li(3).y = 0
        li(3).z = -LiEMass


        'undersupport
        objHlp = Draw3Dobjects.PlaRob(Math.PI, li(3), li)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()


        ' Moving by LiEMass undoes the -LiEMass height used above; with DA 200, LiEMass is -100,
        ' so cylinders built from z 100 down to 0 end up from 0 to -100.
        If insertPartManual Then
            'move the part to its real (device) E-Mass
            Call MoveObject(objSol, 0, 0, LiEMass)
        End If

        Call xDataFuncs.AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Li40 = objSol

    End Function

#End Region

End Module
