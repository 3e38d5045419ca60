Namespace Global.ClassLibraryThings

    Public Class Calculation

        ''' <summary>
        ''' 線分1 (x1,y1)-(x2,y2) が線分2 (x01,y01)-(x02,y02) の直線上にあり、その範囲内に収まるとき True。
        ''' </summary>
        Public Function JdgLineIncruding(x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                                         x01 As Double, y01 As Double, x02 As Double, y02 As Double) As Boolean
            Const Gosa As Double = 0.001 '許容誤差
            Dim dx As Double = x02 - x01
            Dim dy As Double = y02 - y01
            ' L is the length of segment 2. Both the distance and the projection below are divided
            ' by it.
            Dim L As Double = Math.Sqrt(dx * dx + dy * dy)
            '線分2の直線からの距離
            If Math.Abs((x1 - x01) * dy - (y1 - y01) * dx) / L > Gosa Then Return False
            ' The cross product divided by L is the perpendicular distance from the line through
            ' segment 2. For example, segment 2 from (0,0) to (10,0) and a point (5,0.002) give
            ' 0.02/10 = 0.002, which is past Gosa.
            If Math.Abs((x2 - x01) * dy - (y2 - y01) * dx) / L > Gosa Then Return False
            '線分2の方向の位置（0からL）
            Dim t1 As Double = ((x1 - x01) * dx + (y1 - y01) * dy) / L
            ' t1 and t2 are the projections of the endpoints onto segment 2, measured from
            ' (x01,y01) in the same units as L.
            Dim t2 As Double = ((x2 - x01) * dx + (y2 - y01) * dy) / L
            ' Each endpoint may lie up to Gosa past either end of segment 2. The order of segment
            ' 1's endpoints does not matter.
            Return t1 >= -Gosa AndAlso t1 <= L + Gosa AndAlso t2 >= -Gosa AndAlso t2 <= L + Gosa
        End Function

    End Class

End Namespace
