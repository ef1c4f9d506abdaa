<System.Runtime.InteropServices.ComVisible(False)>
Public Class MBSerialPort
    Inherits IO.Ports.SerialPort

    ' Mono's SerialPort never raises DataReceived, so on Mono Open starts a background thread
    ' that raises it through the base class's own OnDataReceived while bytes are waiting, and
    ' the handler reads them. The handler runs on that thread, so the event is never raised
    ' again while a handler still runs. On .NET the base class raises it and no thread starts.
    Private poller As Threading.Thread

    ReadOnly Property Settings() As String
        Get
            ' Rate, parity letter, data bits and stop bits: 9600 with no parity gives "9600,n,8,1".
            Return String.Format("{0},{1},{2},{3}", Me.BaudRate, LCase(Me.Parity.ToString()(0)), Me.DataBits, If(Me.StopBits = IO.Ports.StopBits.OnePointFive, "1.5", CInt(Me.StopBits).ToString()))
        End Get
    End Property

    Shadows Sub Open()
        MyBase.Open()
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            poller = New Threading.Thread(AddressOf PollDataReceived) With {.IsBackground = True}
            poller.Start()
        End If
    End Sub

    Private Sub PollDataReceived()
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim onDataReceived = GetType(IO.Ports.SerialPort).GetMethod("OnDataReceived", flags, Nothing, {GetType(IO.Ports.SerialDataReceivedEventArgs)}, Nothing)
        Dim args = Activator.CreateInstance(GetType(IO.Ports.SerialDataReceivedEventArgs), flags, Nothing, {IO.Ports.SerialData.Chars}, Nothing)
        ' Close and Dispose clear poller, and a new Open replaces it, so this thread then ends.
        Do While poller Is Threading.Thread.CurrentThread AndAlso IsOpen
            Try
                If BytesToRead > 0 Then onDataReceived.Invoke(Me, {args})
            Catch ex As Exception When Not IsOpen OrElse TypeOf ex Is IO.IOException
                Exit Do ' Closed meanwhile, or the device is gone (BytesToRead then fails).
            End Try
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        poller = Nothing
        MyBase.Dispose(disposing)
    End Sub
End Class
