<System.Runtime.InteropServices.ComVisible(False)>
Public Class MBSerialPort
    Inherits IO.Ports.SerialPort

    ReadOnly Property Settings() As String
        Get
            ' Only BaudRate is read, so 9600 gives "9600,n,8,1".
            Return String.Format("{0},n,8,1", Me.BaudRate)
        End Get
    End Property
End Class
