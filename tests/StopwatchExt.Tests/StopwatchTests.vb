Public Class StopwatchTests
    <Fact>
    Public Sub OpensWithTitle()
        Using frm As New StopwatchExt.StopwatchFrm
            frm.Show()
            Assert.Equal("Stopwatch 1.0.0", frm.Text)
        End Using
    End Sub
End Class
