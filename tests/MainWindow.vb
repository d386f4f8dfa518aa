' Every test drives the one window of the program, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module MainWindow
    ' The program's default instance Form1, shown as at the program's start, so its Load has run.
    Public Function Shown() As Form1
        Dim form = DalveLin.My.MyProject.Forms.Form1
        If Not form.Visible Then form.Show()
        Return form
    End Function
End Module
