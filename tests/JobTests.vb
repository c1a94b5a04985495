''' <summary>
''' Runs whole conversions end to end. One test starts the built program as a separate process with
''' a .txt and an .asc on its command line, and the other calls the form's drag handlers directly.
''' Both write Shift-JIS input into a fresh temp folder and check the _J.asc files that appear
''' beside it.
''' </summary>
Public Class JobTests

    ' The program started with a .txt and an .asc converts the .asc only
    <Fact>
    Public Sub CommandLineConvertsAscAndBuzzesOtherFiles()
        Dim folder As String = NewFolder()
        Dim kept As String() = {"Version 4", "SHEET 1 880 680", "WIRE 64 160 16 160", "TEXT 64 96 Left 2 ;Vin 5V", "TEXT 64 200 Left 2 !.tran 1m"}
        Dim asc As String = Path.Combine(folder, "a.asc")
        Dim txt As String = Path.Combine(folder, "b.txt")
        ' The Japanese TEXT comment and the blank line are expected to vanish. The ASCII comment,
        ' the directive and the other records must stay in order ahead of the new LINE records.
        File.WriteAllLines(asc, {kept(0), kept(1), kept(2), "TEXT 64 32 Left 2 ;入力", "", kept(3), kept(4)}, ShiftJis)
        File.WriteAllText(txt, "x")
        Dim output As String = Path.Combine(folder, "a_J.asc")

        ' Each path is quoted so spaces in it survive, and the .txt comes first so it precedes the
        ' .asc.
        Dim start As New ProcessStartInfo("mono", """" & GetType(Global.LTSJText.LTSJText).Assembly.Location & """ """ & txt & """ """ & asc & """")
        start.UseShellExecute = False
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim program As Process = Process.Start(start)
        Try
            ' the file is complete once it holds LINE records and stops growing
            Dim size As Long = -1
            ' Polls for up to 60 seconds (120 × 500 ms) and stops once two reads in a row see the
            ' same length.
            For tries As Integer = 1 To 120
                Threading.Thread.Sleep(500)
                If File.Exists(output) AndAlso File.ReadAllText(output).Contains("LINE") Then
                    Dim length As Long = New FileInfo(output).Length
                    If length = size Then Exit For
                    size = length
                End If
            Next
        Finally
            ' The process is killed in every case, since the test never waits for it to exit.
            program.Kill()
        End Try

        Dim lines As String() = File.ReadAllLines(output, ShiftJis)
        Assert.Equal(kept, lines.Take(kept.Length))
        Assert.NotEmpty(lines.Skip(kept.Length))
        Assert.All(lines.Skip(kept.Length), Sub(l) Assert.StartsWith("LINE Normal ", l))
        ' Ordinal order puts a.asc before a_J.asc ('.' sorts below '_') and b.txt last, so no
        ' output may appear for the .txt.
        Assert.Equal({asc, output, txt}, Directory.GetFiles(folder).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub

    ' Drag-enter accepts file drops only; a drop lists and converts every .asc
    <Fact>
    Public Sub DropListsAndConvertsFileDropsOnly()
        Dim folder As String = NewFolder()
        Dim paths As String() = {Path.Combine(folder, "a.asc"), Path.Combine(folder, "B.ASC")}
        For Each p As String In paths
            File.WriteAllText(p, "TEXT 0 0 Left 2 ;入力" & vbCrLf, ShiftJis)
        Next
        Using form As New DropTarget()
            ' Plain text naming a .asc path must be refused on drag-enter.
            Dim text As New DragEventArgs(New DataObject(DataFormats.Text, paths(0)), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            form.RaiseDragEnter(text)
            Assert.Equal(DragDropEffects.None, text.Effect)

            Dim files As DragEventArgs = FileDrop(paths)
            form.RaiseDragEnter(files)
            Assert.Equal(DragDropEffects.Copy, files.Effect)
            form.RaiseDragDrop(files)

            ' The list box holds the dropped paths in drop order, including the one with an
            ' uppercase extension.
            Assert.Equal(paths, CType(form.Controls("ListBox1"), ListBox).Items.Cast(Of String)())
        End Using
        Assert.Contains("LINE Normal", File.ReadAllText(Path.Combine(folder, "a_J.asc")))
        Assert.Contains("LINE Normal", File.ReadAllText(Path.Combine(folder, "B_J.asc")))
    End Sub
End Class
