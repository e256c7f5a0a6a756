Public Class SampleTests

    Private Shared Function Row(ByVal list As ListView) As String()
        Return list.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(item) item.Text).ToArray()
    End Function

    ''' <summary>Rewrites the device file with a new sample, as a measurement on the device does.</summary>
    Private Shared Sub TakeSample(ByVal reply As String, ParamArray changes() As String)
        WriteDevice(changes.Concat({"6000: " & reply}).ToArray())
        Assert.True(WaitFor(Function() LogLines().Contains("IN 40 6000 0 " & reply)))
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub NewSampleShowsWithTheChosenDecimalSeparator()
        WriteDevice()
        WithForm(Sub(form)
                     form.m_cboDecimalSep.SelectedItem = ","
                     TakeSample("00 00 " & SingleBytes(1.234, 0.5, 2, 0.016))
                     Assert.Equal({"1,23", "0,50", "2,00", "0,02"}, Row(form.lstvDExportTest))
                     ' Only a colorimetric device is asked for remission and Lab.
                     Assert.DoesNotContain(LogLines(), Function(line) line.StartsWith("IN 40 6002") Or line.StartsWith("IN 40 6003"))
                     Assert.Empty(Messages)
                 End Sub)
    End Sub

    <Fact>
    Public Sub SampleReplyLayouts()
        WriteDevice()
        WithForm(Sub(form)
                     ' A reply longer than 17 bytes carries C, M, Y and K from offset 2.
                     TakeSample("00 00 " & SingleBytes(1, 2, 3, 4))
                     Assert.Equal({1.0, 2.0, 3.0, 4.0}, Act_Density)
                     ' A short reply in transmission mode puts its one density at Act_Color.
                     TakeSample("02 01 " & SingleBytes(1.5))
                     Assert.Equal({0, 1.5, 0, 0}, Act_Density)
                     ' A short reply in another mode puts it in K.
                     TakeSample("01 00 " & SingleBytes(0.75))
                     Assert.Equal({0, 0, 0, 0.75}, Act_Density)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ColorimetricDeviceShowsRemissionAndLab()
        Dim remission As String = String.Join(" ", Enumerable.Range(0, 31).Select(Function(i) (i * 100).ToString("X4")).Select(Function(word) word.Substring(2) & " " & word.Substring(0, 2)))
        Dim colorimetric() As String = {"2000: 42 34 30 34 30 33 31 00 00 00 00 00", "6002: " & remission, "6003: " & SingleBytes(52.3, -12.5, 30.1)}
        WriteDevice(colorimetric)
        WithForm(Sub(form)
                     form.m_cboDecimalSep.SelectedItem = "."
                     TakeSample("00 00 " & SingleBytes(1, 1, 1, 1), colorimetric)
                     Dim points = form.graDExportTest.Series(0).Points
                     Assert.Equal(Enumerable.Range(0, 31).Select(Function(i) i / 100), points.Select(Function(point) point.YValues(0)))
                     Assert.Equal({"52.30", "-12.50", "30.10"}, Row(form.lstLabValues))
                 End Sub)
    End Sub

End Class
