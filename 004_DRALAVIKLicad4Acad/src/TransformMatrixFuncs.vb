' Builds 4x4 homogeneous transformation matrices in arrays supplied by the caller, and applies
' ready-made AutoCAD transformations to drawing entities. Each matrix builder first resets its
' target through IdentityMatrix, then fills only the entries it needs. Combined transforms are
' formed by chaining MultMatrix over local work arrays, and the result is then copied out.
' Matrices act on column vectors, with translation in the last column. The entity helpers in the
' second module do not use these arrays; they pass AutoCAD Matrix3d values to Entity.TransformBy,
' either for one entity or for each Entity found in a Collection.
Option Strict Off
Option Explicit On
Imports System.Math

Module TransformMatrixFuncs
    '============================================================================
    'die Matrix komplett auf 0 setzen
    '============================================================================
    Public Sub ClearMatrix(ByRef transMat)
        transMat(0, 0) = 0# : transMat(0, 1) = 0# : transMat(0, 2) = 0# : transMat(0, 3) = 0#
        transMat(1, 0) = 0# : transMat(1, 1) = 0# : transMat(1, 2) = 0# : transMat(1, 3) = 0#
        transMat(2, 0) = 0# : transMat(2, 1) = 0# : transMat(2, 2) = 0# : transMat(2, 3) = 0#
        transMat(3, 0) = 0# : transMat(3, 1) = 0# : transMat(3, 2) = 0# : transMat(3, 3) = 0#
    End Sub
    '============================================================================
    'Identitaetsmatrix erstellen
    '============================================================================
    Public Sub IdentityMatrix(ByRef transMat)
        ' Clearing first ensures that no value left from an earlier use survives off the diagonal.
        ClearMatrix(transMat)
        transMat(0, 0) = 1# : transMat(1, 1) = 1# : transMat(2, 2) = 1# : transMat(3, 3) = 1#
    End Sub
    '=============================================================================
    'Multiplikation von m1 mit m2
    'dabei wird die Multiplikation von rechts mit m2 gemacht
    '
    '         | m2(0,0) m2(0,1) m2(0,2) m2(0,3) |
    '         | m2(1,0) m2(1,1) m2(1,2) m2(1,3) |
    ' rm(i,j)=| m2(2,0) m2(2,1) m2(2,2) m2(2,3) |*m1(i,j)
    '         | m2(3,0) m2(3,1) m2(3,2) m2(3,3) |
    '
    '=============================================================================
    Public Sub MultMatrix(ByRef rm, ByRef m1, ByRef m2)
        ' rm is cleared before any input is read, so it must be a different array from m1 and m2,
        ' otherwise an input is zeroed before use.
        Dim i, j, k As Integer
        'zuerst wird die Resultatsmatrix geloescht
        ClearMatrix(rm)
        'Multiplikation
        For i = 0 To 3
            For j = 0 To 3
                For k = 0 To 3
                    ' rm(j, i) sums m2(j, k) * m1(k, i) over k, so rm ends up as the ordinary
                    ' product m2 · m1; applied to a column vector, m1 acts first and m2 second.
                    rm(j, i) = rm(j, i) + m1(k, i) * m2(j, k)
                Next
            Next
        Next
    End Sub
    '=============================================================================
    'Berechnung der Normale
    'gib die Vektoren an
    '
    '     |y1*z2-y2*z1|
    '  N= |x2*z1-x1*z2|
    '     |x1*y2-x2*y1|
    '=============================================================================
    Public Sub GetNormaleVektor(ByVal Normale As TypeDefs.Vector, ByVal v1 As TypeDefs.Vector, ByVal v2 As TypeDefs.Vector)
        Dim x1 As Double
        Dim y1 As Double
        Dim z1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim z2 As Double
        ' The formula lines below give the cross product v1 × v2, which is perpendicular to both:
        ' v1 = (1,0,0) and v2 = (0,1,0) give (0,0,1), and swapping v1 and v2 flips the sign.
        x1 = v1.x : y1 = v1.y : z1 = v1.z
        x2 = v2.x : y2 = v2.y : z2 = v2.z
        'Berechnung der Normalen
        Normale.x = y1 * z2 - y2 * z1
        Normale.y = x2 * z1 - x1 * z2
        Normale.z = x1 * y2 - x2 * y1
    End Sub
    '=============================================================================
    'Verschiebungsmatrix erzeugen
    '=============================================================================
    Public Sub GetTranslationMatrix(ByRef TranslMat, ByVal x, ByVal y, ByVal z)
        'die Identitaetsmatrix erstellen
        IdentityMatrix(TranslMat)
        ' Offsets go into the last column, which multiplies the homogeneous 1 of a column vector:
        ' the point (1,2,3,1) with x = 10, y = 0, z = 0 becomes (11,2,3,1).
        TranslMat(0, 3) = x
        TranslMat(1, 3) = y
        TranslMat(2, 3) = z
    End Sub
    '=============================================================================
    'Rotationsmatrix um X-Achse mit Winkel phi (Richtung y->z)
    '=============================================================================
    Public Sub GetXRotationMatrix(ByRef ROTMat, ByVal phi)
        ' phi is taken in radians, as System.Math.Cos and Sin expect; this holds for all three
        ' axis rotations.
        Dim co As Double
        Dim si As Double
        'zuerst die Identitaetsmatrix erzeugen
        IdentityMatrix(ROTMat)
        'wegen Geschwindigkeit die Funktionen nur einmal aufrufen...
        co = Cos(phi)
        si = Sin(phi)
        'die Matrix erzeugen
        ROTMat(1, 1) = co : ROTMat(1, 2) = -si
        ' Only the y and z rows and columns change, so x stays fixed; for phi = π/2 the point
        ' (0,1,0) goes to (0,0,1).
        ROTMat(2, 1) = si : ROTMat(2, 2) = co
    End Sub
    '=============================================================================
    'Rotationsmatrix um Y-Achse mit Winkel phi (Richtung x->z)
    '=============================================================================
    Public Sub GetYRotationMatrix(ByRef ROTMat, ByVal phi)
        Dim co As Double
        Dim si As Double
        'zuerst die Identitaetsmatrix erzeugen
        IdentityMatrix(ROTMat)
        'wegen Geschwindigkeit die Funktionen nur einmal aufrufen...
        co = Cos(phi)
        si = Sin(phi)
        'die Matrix erzeugen
        ROTMat(0, 0) = co : ROTMat(0, 2) = si
        ' +si sits in row 0 and -si in row 2, so for phi = π/2 the point (0,0,1) moves to (1,0,0)
        ' and (1,0,0) moves to (0,0,-1), while y is unchanged.
        ROTMat(2, 0) = -si : ROTMat(2, 2) = co
    End Sub
    '=============================================================================
    'Rotationsmatrix um Z-Achse mit Winkel phi (Richtung x->y)
    '=============================================================================
    Public Sub GetZRotationMatrix(ByRef ROTMat, ByVal phi)
        Dim co As Double
        Dim si As Double
        'zuerst die Identitaetsmatrix erzeugen
        IdentityMatrix(ROTMat)
        'wegen Geschwindigkeit die Funktionen nur einmal aufrufen...
        co = Cos(phi)
        si = Sin(phi)
        'die Matrix erzeugen
        ROTMat(0, 0) = co : ROTMat(0, 1) = -si
        ' Only x and y mix and z stays fixed; for phi = π/2 the point (1,0,0) goes to (0,1,0).
        ROTMat(1, 0) = si : ROTMat(1, 1) = co
    End Sub
    '=============================================================================
    'Rotationsmatrix mit Drehen um einen Punkt (bzw Drehen am Punkt)
    '=============================================================================
    Public Sub GetAtPointRotationMatrix(ByRef ROTMat, ByVal x, ByVal y, ByVal z,
                 ByVal alpha, ByVal beta, ByVal phi)
        'als erstes die Translationsmatrix erzeugen (den Punkt in den Ursprung verschieben)
        'dann um die gegebenen Winkel drehen
        'und wieder zum Punkt zurueckverschieben


        Dim l, m As Integer
        ' The two work arrays take turns as product target, so no MultMatrix call writes into one
        ' of its own inputs.
        Dim translmat1(3, 3) As Double
        Dim rotm(3, 3) As Double
        Dim rm(3, 3) As Double


        'Die Verschiebungsmatrix erzeugen
        GetTranslationMatrix(translmat1, -x, -y, -z) 'verschieben
        GetXRotationMatrix(rotm, alpha)
        ' Each new matrix is multiplied onto the left of the running product, giving T(x,y,z) ·
        ' Rz(phi) · Ry(beta) · Rx(alpha) · T(-x,-y,-z). A point is shifted so that (x,y,z) sits at
        ' the origin, turned about X, then Y, then Z, and shifted back. Changing the order of
        ' these calls changes the result, because rotations do not commute.
        MultMatrix(rm, rotm, translmat1)
        GetYRotationMatrix(rotm, beta) 'drehen
        MultMatrix(translmat1, rotm, rm)
        GetZRotationMatrix(rotm, phi) 'drehen
        MultMatrix(rm, rotm, translmat1)
        GetTranslationMatrix(rotm, x, y, z)
        MultMatrix(translmat1, rotm, rm)
        'die Resultatsmatrix umrechnen
        For l = 0 To 3
            ' The result is copied entry by entry into the caller's array; (x,y,z) itself maps to
            ' itself, because the rotations keep the origin fixed and the two shifts cancel.
            For m = 0 To 3
                ROTMat(l, m) = translmat1(l, m)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds a matrix whose third column is (a, B, c) divided by a scalar, so it carries the Z
    ''' axis (0,0,1) onto that direction, while the first two columns complete the frame.
    ''' </summary>
    Public Sub GetAlignZMatrix(ByRef ROTMat, ByVal a, ByVal B, ByVal c)
        Dim i, j As Integer
        Dim trmat(3, 3) As Double
        Dim y As Double 'hilfsvariable
        Dim q As Double 'Hilfsvariable fuer den Betrag

        IdentityMatrix(trmat)
        q = Math.nmWurzel(Math.nmQuadrat(CDbl(B)) + Math.nmQuadrat(CDbl(c)))
        ' q depends only on B and c, and it divides several entries below, so the zero case gets
        ' its own fixed matrix.
        If q <> 0 Then 'q auf Null pruefen
            y = Math.nmWurzel(Math.nmQuadrat(CDbl(a)) + Math.nmQuadrat(CDbl(B)) + Math.nmQuadrat(CDbl(c)))
            trmat(0, 0) = q / y
            trmat(1, 0) = (-a * B) / (y * q)
            trmat(2, 0) = (-a * c) / (y * q)
            trmat(3, 0) = 0
            '
            trmat(0, 1) = 0
            ' Column 1 is (0, c, -B) / q: it has no x part, and its dot product with (a, B, c) is
            ' B·c − c·B = 0.
            trmat(1, 1) = c / q
            trmat(2, 1) = -B / q
            trmat(3, 1) = 0
            '
            trmat(0, 2) = a / y
            trmat(1, 2) = B / y
            trmat(2, 2) = c / y
            trmat(3, 2) = 0
            '
            trmat(0, 3) = 0
            trmat(1, 3) = 0
            trmat(2, 3) = 0
            trmat(3, 3) = 1
        Else
            trmat(0, 0) = 0
            trmat(1, 0) = 0
            ' In this branch a must be nonzero, because a / Abs(a) supplies its sign: for a = -3,
            ' trmat(0,2) = -1 and trmat(2,0) = 1, so Z is carried to (-1,0,0), X to (0,0,1), and Y
            ' stays fixed.
            trmat(2, 0) = -a / Abs(a)
            trmat(3, 0) = 0
            '
            trmat(0, 1) = 0
            trmat(1, 1) = 1
            trmat(2, 1) = 0
            trmat(3, 1) = 0
            '
            trmat(0, 2) = a / Abs(a)
            trmat(1, 2) = 0
            trmat(2, 2) = 0
            trmat(3, 2) = 0
            '
            trmat(0, 3) = 0
            trmat(1, 3) = 0
            trmat(2, 3) = 0
            trmat(3, 3) = 1
        End If

        'die Resultatsmatrix umrechnen
        For i = 0 To 3
            For j = 0 To 3
                ' ROTMat receives the values element by element, so it must already be an array
                ' indexable up to (3, 3).
                ROTMat(i, j) = trmat(i, j)
            Next
        Next
    End Sub
End Module

''' <summary>
''' Each collection routine walks the Collection and passes only items that are Entity instances to
''' the single-entity routine, silently skipping everything else.
''' </summary>
Module TransformObjFuncs
    '=============================================================================
    'nur Verschieben um dx,dy einer Collection:
    '=============================================================================
    Public Sub MoveObjects(ByVal Objects As Collection, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Dim i As Object
        For Each i In Objects
            If TypeOf i Is Autodesk.AutoCAD.DatabaseServices.Entity Then
                MoveObject(CType(i, Autodesk.AutoCAD.DatabaseServices.Entity), x, y, z)
            End If
        Next i
    End Sub
    Public Sub MoveObject(ByVal AcadObj As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        ' TransformBy changes the entity in place, so the caller must have it open for write;
        ' Displacement shifts it by (x, y, z).
        AcadObj.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(New Autodesk.AutoCAD.Geometry.Vector3d(x, y, z)))
    End Sub
    '=============================================================================
    'um X-Achse rotieren einer Collection:
    '=============================================================================
    Public Sub RotateObjectsAboutX(ByVal Objects As Collection, ByVal angle As Double)
        Dim i As Object
        For Each i In Objects
            If TypeOf i Is Autodesk.AutoCAD.DatabaseServices.Entity Then
                RotateObjectAboutX(CType(i, Autodesk.AutoCAD.DatabaseServices.Entity), angle)
            End If
        Next i
    End Sub
    Public Sub RotateObjectAboutX(ByVal AcadObj As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal angle As Double)
        ' The angle is in radians, and the axis passes through the world origin rather than
        ' through the entity, so an entity away from the origin also changes position.
        AcadObj.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(angle, Autodesk.AutoCAD.Geometry.Vector3d.XAxis, Autodesk.AutoCAD.Geometry.Point3d.Origin))
    End Sub
    '=============================================================================
    'um Y-Achse rotieren einer Collection:
    '=============================================================================
    Public Sub RotateObjectsAboutY(ByVal Objects As Collection, ByVal angle As Double)
        Dim i As Object
        For Each i In Objects
            If TypeOf i Is Autodesk.AutoCAD.DatabaseServices.Entity Then
                RotateObjectAboutY(CType(i, Autodesk.AutoCAD.DatabaseServices.Entity), angle)
            End If
        Next i
    End Sub
    Public Sub RotateObjectAboutY(ByVal AcadObj As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal angle As Double)
        ' The same rule applies as for X: radians, with the axis through the world origin.
        AcadObj.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(angle, Autodesk.AutoCAD.Geometry.Vector3d.YAxis, Autodesk.AutoCAD.Geometry.Point3d.Origin))
    End Sub
    '=============================================================================
    'um Z-Achse rotieren einer Collection:
    '=============================================================================
    Public Sub RotateObjectsAboutZ(ByVal Objects As Collection, ByVal angle As Double)
        Dim i As Object
        For Each i In Objects
            If TypeOf i Is Autodesk.AutoCAD.DatabaseServices.Entity Then
                RotateObjectAboutZ(CType(i, Autodesk.AutoCAD.DatabaseServices.Entity), angle)
            End If
        Next i
    End Sub
    Public Sub RotateObjectAboutZ(ByVal AcadObj As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal angle As Double)
        ' Rotation is about the world Z axis through the origin, with the angle in radians.
        AcadObj.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(angle, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, Autodesk.AutoCAD.Geometry.Point3d.Origin))
    End Sub
End Module
