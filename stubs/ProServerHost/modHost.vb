' Stand-in for the Pro-Server runtime that loads an action: it does the host's part and no more.
'   ProServerHost <Part> setup [paramfile]        ParameterSheet with the saved text (or ""), saves what it returns on OK (1)
'   ProServerHost <Part> run [paramfile] [count]  Parameter, InitAction, WriteAction count times, DeleteAction
' <Part> is the part's RootNamespace (ProCfAlarm, ProActual, ...); its assembly is found in the part's
' bin folder of this suite. The default parameter file is <Part>.param in the current folder.
Module modHost

    <STAThread()> Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: ProServerHost <Part> setup|run [paramfile] [count]")
            Return 2
        End If
        Dim part As String = args(0)
        Dim paramFile As String = If(args.Length > 2, args(2), part & ".param")
        Dim root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        Dim found() As String = IO.Directory.GetFiles(root, part & ".dll", IO.SearchOption.AllDirectories)
        Dim dll As String = Array.Find(found, Function(f) f.Contains(IO.Path.DirectorySeparatorChar & "src" & IO.Path.DirectorySeparatorChar & "bin" & IO.Path.DirectorySeparatorChar))
        If dll Is Nothing Then
            Console.WriteLine("part not built: " & part)
            Return 2
        End If
        Dim action As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(dll).GetType(part & ".ActionContent", True))
        Dim saved As String = If(IO.File.Exists(paramFile), IO.File.ReadAllText(paramFile), "")

        If args(1) = "setup" Then
            Dim result As String = ""
            Dim ret As Integer = action.ParameterSheet(saved, result)
            Console.WriteLine("ParameterSheet: " & ret)
            If ret = 1 Then IO.File.WriteAllText(paramFile, result)
            Return If(ret = 1, 0, ret)
        End If

        Dim count As Integer = If(args.Length > 3, CInt(args(3)), 1)
        action.Parameter = saved
        Dim name As Object = part
        Console.WriteLine("InitAction: " & action.InitAction(1, name))
        For i As Integer = 1 To count
            Console.WriteLine("WriteAction: " & action.WriteAction("", 0, Nothing, 0))
        Next
        action.DeleteAction()
        Console.WriteLine("DeleteAction")
        Return 0
    End Function

End Module
