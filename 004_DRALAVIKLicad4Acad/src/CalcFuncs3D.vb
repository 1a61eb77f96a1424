Module CalcFuncs3D
	''' <summary>
	''' calculates the distance between two points in xyz
	''' </summary>
	Public Function XYZDistance(ByVal Point1 As TypeDefs.Vector, ByVal Point2 As TypeDefs.Vector) As Double
		Dim pt1 As Double = Point1.x
		Dim pt2 As Double = Point2.x
		Dim a1 As Double = (pt1 - pt2) ^ 2

		pt1 = Point1.y
		pt2 = Point2.y
		Dim b1 As Double = (pt1 - pt2) ^ 2

		pt1 = Point1.z
		pt2 = Point2.z
		Dim c1 As Double = (pt1 - pt2) ^ 2

		' The sum of squared differences goes to nmWurzel. For example, (0,0,0) and (1,2,2)
		' give 1+4+4 = 9.
		XYZDistance = nmWurzel(a1 + b1 + c1)
	End Function
End Module
