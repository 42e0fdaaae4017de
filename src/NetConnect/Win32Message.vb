' Turns a Win32 error code into the system's message text through a kernel32 FormatMessage call.
Imports System
Imports System.Text          'Text.StringBuilder.Append() を使用できます。
Imports System.Runtime.InteropServices

Namespace NetConnect
Module Win32Message
    '	FORMAT_MESSAGE_FROM_SIYSTEMメソッドが宣言されているDLLを指定します。
    <DllImport("Kernel32.dll", EntryPoint:="FormatMessage")>
    Public Function FormatMessage(ByVal dwFlags As Integer, _
ByRef lpSource As IntPtr, _
ByVal dwMessageId As Integer, _
ByVal dwLanguageId As Integer, _
ByVal lpBuffer As System.Text.StringBuilder, _
ByVal nSize As Integer, _
ByRef Arguments As IntPtr) As Integer
    End Function

    Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000

    Public Function GetErrormessage(ByVal errCode As Integer) As String
        ' The capacity of 255 limits the message length, and language 0 lets the system choose the
        ' language; if FormatMessage fails, the builder stays empty and an empty string is
        ' returned.
        Dim sb As New System.Text.StringBuilder(255)
        FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, IntPtr.Zero, errCode, 0, sb, sb.Capacity, IntPtr.Zero)
        Return sb.ToString()

    End Function
End Module
End Namespace
