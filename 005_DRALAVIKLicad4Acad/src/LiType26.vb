' Builds the Federbuchse as one plain cylinder along Z, from z = h down to the origin, sized by
' the TYPE26 record's a. The article code and the current global LiEMass are attached as xdata.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType26

    ''' <summary>
    ''' Federbüchse in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid der Federbuchse</returns>
    ''' <remarks></remarks>
    Public Function Li26(ByVal strLiArtikel As String) As Solid3d
        Dim Buchse As TYPE26
        Dim punkte(7) As Vector
        Dim Federbuchse As Solid3d

        Buchse = GlobalDbVar.DimDataDb.LiDB_GetType26(strLiArtikel)

        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = Buchse.h

        punkte(1).x = 0
        punkte(1).y = 0
        punkte(1).z = 0

        Federbuchse = PlaZyl(punkte(0), punkte(1), Buchse.a)

        ' LiEMass is not set here, so the xdata carries whatever value the caller or an earlier
        ' builder left in the global.
        AddXdataToLISEGApart(Federbuchse, strLiArtikel, GlobalVars.LiEMass)

        Return Federbuchse

    End Function

End Module
