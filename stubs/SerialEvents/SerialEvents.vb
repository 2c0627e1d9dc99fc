' Stand-in for the SerialPort.DataReceived event, which Mono never raises.
' Usage: SerialEvents.exe program.exe [arguments]. It runs the program in this AppDomain,
' resolving the program's assemblies from the program's folder, and every 10 ms, for each serial
' port field of the open forms that is open and has bytes pending, calls the port's internal
' OnDataReceived, so the form's own DataReceived handler does the work.
Imports System.IO.Ports
Imports System.Reflection

Module SerialEvents
    Private strProgramFolder As String

    <STAThread>
    Function Main(args() As String) As Integer
        strProgramFolder = IO.Path.GetDirectoryName(IO.Path.GetFullPath(args(0)))
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveFromProgramFolder
        Dim poller As New Threading.Thread(AddressOf Poll) With {.IsBackground = True}
        poller.Start()
        Return AppDomain.CurrentDomain.ExecuteAssembly(args(0), args.Skip(1).ToArray)
    End Function

    Private Function ResolveFromProgramFolder(sender As Object, e As ResolveEventArgs) As Assembly
        Dim strPath As String = IO.Path.Combine(strProgramFolder, New AssemblyName(e.Name).Name & ".dll")
        If IO.File.Exists(strPath) Then Return Assembly.LoadFrom(strPath)
        Return Nothing
    End Function

    Private Sub Poll()
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim onDataReceived As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", flags, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)
        Dim eventArgs As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), flags, Nothing, {SerialData.Chars}, Nothing)
        Do
            Threading.Thread.Sleep(10)
            Try
                For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
                    For Each field As FieldInfo In frm.GetType.GetFields(flags)
                        If field.FieldType IsNot GetType(SerialPort) Then Continue For
                        Dim port As SerialPort = field.GetValue(frm)
                        If port IsNot Nothing AndAlso port.IsOpen AndAlso port.BytesToRead > 0 Then onDataReceived.Invoke(port, {eventArgs})
                    Next
                Next
            Catch ex As Exception
                ' Forms and ports open and close while this runs: look again next time.
            End Try
        Loop
    End Sub
End Module
