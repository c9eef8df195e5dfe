' Declares the kernel32 Beep function for managed callers, taking a tone frequency in hertz and a
' duration in milliseconds.
Option Explicit On 
Option Strict On

Imports System.Runtime.InteropServices

Public Class Win32

    <DllImport("kernel32.dll", _
     EntryPoint:="Beep", _
     CharSet:=CharSet.Auto, _
     SetLastError:=True)> _
    Public Shared Function Beep( _
    ByVal freq As Integer, _
    ByVal duration As Integer) _
    As Boolean

    End Function

End Class
