' Builds SolidWorks MathPoint and MathVector objects from three separate coordinates by packing
' them into a three-element Double array and passing that array to the given MathUtility.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Module mdlUCS
    ''' <summary>
    ''' Public module settings that start at 3; neither function here reads them.
    ''' </summary>
    Public nDecimalDepth As Integer = 3
    Public nDecimalLocation As Integer = 3

    Public Function CreatePoint(ByRef swMathUtil As MathUtility, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathPoint
        '**********************************************************************
        ' Creates math point from x,y,z coordinates
        '**********************************************************************
        Dim vPoint(0 To 2) As Double

        'Point
        vPoint(0) = X
        vPoint(1) = Y
        vPoint(2) = Z
        ' The index order is X, Y, Z, so CreatePoint(util, 1, 2, 3) passes {1, 2, 3}; the ByRef
        ' utility is only used and never reassigned.
        CreatePoint = swMathUtil.CreatePoint(vPoint)
    End Function

    Public Function CreateVector(ByRef swMathUtil As MathUtility, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathVector
        '**********************************************************************
        ' Creates math vector from x,y,z coordinates
        '**********************************************************************
        Dim vVector(0 To 2) As Double

        'Vector
        vVector(0) = X
        vVector(1) = Y
        vVector(2) = Z
        ' Uses the same packing as CreatePoint; only the MathUtility method called differs.
        CreateVector = swMathUtil.CreateVector(vVector)
    End Function
End Module
