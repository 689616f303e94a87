''' <summary>
''' Keeps the last ten integer samples in a circular buffer, overwriting the oldest, and returns the
''' mean of the filled slots; slots still holding -1 are skipped, so early averages cover only the
''' samples given so far.
''' </summary>
Public Class clsAverager
    Const itemsToUse As Integer = 10
    Const noVal As Integer = -1
    Dim items() As Integer
    Dim curVal As Integer = 0

    Public Sub New()
        ReDim items(itemsToUse - 1)
        For i As Integer = 0 To UBound(items)
            items(i) = -1
        Next
    End Sub

    Public Function GetAverage(ByVal nextVal As Integer)
        items(curVal) = nextVal
        curVal = (curVal + 1) Mod itemsToUse

        Dim Total, counter As Integer
        counter = 0
        Total = 0
        For i As Integer = 0 To UBound(items)
            If items(i) <> noVal Then
                Total += items(i)
                counter += 1
            End If
        Next

        Return (Total / counter)
    End Function
End Class
