''' <summary>
''' Example program of the ExplorerControls library: shows its open dialog (with a filter and
''' several files allowed) and its save dialog (with Append on) and prints what they return, then
''' saves the open dialog's state to the XML file named on the command line and loads it again.
''' </summary>
Module Program

    <STAThread()>
    Sub Main(ByVal args As String())
        Dim open As New ExplorerControls.OpenFileDialog()
        open.Filter = "Images|*.jpg;*.jpeg;*.bmp|All files|*.*"
        open.SelectedFilterIndex = 0
        open.Multiselect = True
        If open.ShowDialog() = DialogResult.OK Then
            Console.WriteLine("Open: FileName " & open.FileName)
            For Each name As String In open.FileNames
                Console.WriteLine("Open: FileNames " & name)
            Next
        Else
            Console.WriteLine("Open: cancelled")
        End If

        Dim save As New ExplorerControls.SaveFileDialog()
        save.Filter = "Text|*.txt|All files|*.*"
        save.SelectedFilterIndex = 0
        save.Append = True
        If save.ShowDialog() = DialogResult.OK Then
            Console.WriteLine("Save: FileName " & save.FileName)
        Else
            Console.WriteLine("Save: cancelled")
        End If

        If args.Length = 0 Then
            Console.WriteLine("Give an XML file to save the open dialog's state to.")
            Return
        End If
        open.SaveState(args(0))
        Console.WriteLine("State saved to " & args(0))
        Dim restored As New ExplorerControls.OpenFileDialog()
        restored.LoadState(args(0))
        Dim state As DataSet = restored.SaveState()
        Dim row As DataRow = state.Tables("State").Rows(0)
        Console.WriteLine("Restored: view " & row("View") & ", size " & row("Width") & " x " & row("Height") & ", folder " & row("Folder"))
        For Each col As DataRow In state.Tables("Columns").Rows
            Console.WriteLine("Restored: column " & col("Text") & ", width " & col("Width"))
        Next
    End Sub

End Module
