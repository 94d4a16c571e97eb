' Returns the segment p1-p2 shifted sideways by dOffset, or Nothing when the two points coincide
' or an error occurs.
Imports System.Math
Imports AlviLor

Namespace GeoTools
Module LineOffsetter

  Public Function OffsetLine(ByVal p1 As ETPoint, ByVal p2 As ETPoint, ByVal dOffset As Double) As ETLine
    Dim x1, x2, y1, y2, s As Double

    x1 = p1.X : y1 = p1.Y : x2 = p2.X : y2 = p2.Y
    Try
      s = Sqrt((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2))

      If s > 0 Then
        Dim x5, y5, x6, y6 As Double
        ' Both ends move along the unit normal (y2-y1, x1-x2)/s, so a positive dOffset shifts to
        ' the right of p1→p2: (0,0)-(10,0) with offset 2 gives (0,-2)-(10,-2).
        x5 = x1 + dOffset * (y2 - y1) / s
        y5 = y1 + dOffset * (x1 - x2) / s
        x6 = x2 + dOffset * (y2 - y1) / s
        y6 = y2 + dOffset * (x1 - x2) / s
        Dim pPt1 As New ETPoint
        pPt1.X = x5 : pPt1.Y = y5
        Dim pPt2 As New ETPoint
        pPt2.X = x6 : pPt2.Y = y6
        Dim pETLine As New ETLine
        pETLine.Start = pPt1 : pETLine.[End] = pPt2
        OffsetLine = pETLine
      Else
        OffsetLine = Nothing
      End If
    Catch
      InputDialogs.ShowMessage(Err.Description, "OffsetLine", False)
      OffsetLine = Nothing
    End Try

  End Function

End Module
End Namespace
