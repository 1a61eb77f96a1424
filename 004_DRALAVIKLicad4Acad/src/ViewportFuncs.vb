Option Strict Off
Option Explicit On
Module ViewportFuncs
    Public Sub AnsichtIsoSW()
        ' (-1,-1,1) points toward negative X, negative Y and positive Z.
        Dim myVektor(0 To 2) As Double

        'Punkte in myVektor definieren
        myVektor(0) = -1 : myVektor(1) = -1 : myVektor(2) = 1
    End Sub
    Public Sub AnsichtTop()
        ' (0,0,1) is the +Z direction.
        Dim myVektor(0 To 2) As Double

        'Punkte in myVektor definieren
        myVektor(0) = 0 : myVektor(1) = 0 : myVektor(2) = 1
    End Sub
End Module
