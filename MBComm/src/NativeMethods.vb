''' <summary>
''' Declares Win32 entry points from user32, kernel32 and gdi32 so that code elsewhere in the
''' assembly can call them. The class holds no logic or state of its own.
''' </summary>
Friend Class NativeMethods
	''' <summary>
	''' Auto together with LPTStr marshals both strings in the platform's character set, so this
	''' wide-or-ANSI choice differs from the explicit ANSI aliases below.
	''' </summary>
	Friend Declare Auto Function FindWindow Lib "user32.dll" Alias "FindWindow" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpClassName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpWindowName As String) As IntPtr
	Friend Declare Function GetThreadLocale Lib "kernel32" Alias "GetThreadLocale" () As Integer
	''' <summary>
	''' The ANSI entry point is bound, so the message name is marshalled as an ANSI string.
	''' </summary>
	Friend Declare Function RegisterWindowMessage Lib "user32" Alias "RegisterWindowMessageA" (ByVal lpString As String) As UInteger
	Friend Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)
	Friend Declare Function AddFontResource Lib "gdi32" Alias "AddFontResourceA" (ByVal lpFileName As String) As Integer
	Friend Declare Sub SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer)
	''' <summary>
	''' lParam is passed ByRef, so the native side receives a pointer to the caller's RECT and can
	''' fill it in.
	''' </summary>
	Friend Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As RECT) As Integer
	''' <summary>
	''' The high-order bit of the result is set while the key is down, and the low-order bit
	''' reflects toggle keys.
	''' </summary>
	Friend Declare Function GetKeyState Lib "user32" Alias "GetKeyState" (ByVal nVirtKey As Integer) As Short
	''' <summary>
	''' Queues the message and returns without waiting for it to be processed.
	''' </summary>
	Friend Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As UInteger, ByVal wMsg As UInteger, ByVal wParam As UInteger, ByVal lParam As UInteger) As UInteger
End Class
