' 一時フォルダーに Shift-JIS の .asc を書き、フォームへのドロップで変換して結果を読む
Friend Class DropTarget
    Inherits Global.LTSJText.LTSJText

    ''' <summary>
    ''' Exposes the protected drag handlers so tests can call them without a real drag and drop.
    ''' </summary>
    Public Sub RaiseDragEnter(e As DragEventArgs)
        OnDragEnter(e)
    End Sub

    Public Sub RaiseDragDrop(e As DragEventArgs)
        OnDragDrop(e)
    End Sub
End Class

Friend Module TestFiles
    Friend ReadOnly ShiftJis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    Friend Function NewFolder() As String
        ' A GUID in N format gives each call its own folder, so tests never see each other's
        ' output.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ltsj" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Friend Function FileDrop(paths As String()) As DragEventArgs
        ' Effect starts as None, so any Copy seen later was set by the drag-enter handler.
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
    End Function

    ' TEXT 行を一つ変換し、出力の LINE レコードを返す
    Friend Function LineRecords(textLine As String) As String()
        Dim asc As String = Path.Combine(NewFolder(), "t.asc")
        File.WriteAllText(asc, "Version 4" & vbCrLf & textLine & vbCrLf, ShiftJis)
        Using form As New DropTarget()
            form.RaiseDragDrop(FileDrop({asc}))
        End Using
        ' ChangeExtension with Nothing strips .asc, so t.asc yields t_J.asc. The file is read as
        ' soon as the drop returns, so conversion must finish inside OnDragDrop.
        Return File.ReadAllLines(Path.ChangeExtension(asc, Nothing) & "_J.asc", ShiftJis).Where(Function(l) l.StartsWith("LINE")).ToArray()
    End Function
End Module
