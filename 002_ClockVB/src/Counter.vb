' Busy-waits ten seconds, beeping briefly at 440 Hz each second through Win32.Beep, then sounds a
' long 880 Hz beep and shows a message box.
Option Explicit On 
Option Strict On

Public Class Counter
    Public Sub Count()
        Dim dtEnd As DateTime
        Dim dtNextBeep As DateTime
        Dim nowTicks As Long

        dtNextBeep = DateTime.Now
        dtEnd = dtNextBeep.AddSeconds(10)
        dtNextBeep = dtNextBeep.AddSeconds(1)

        While True

            nowTicks = DateTime.Now.Ticks
            If dtEnd.Ticks < nowTicks Then
                Exit While
            End If

            If dtNextBeep.Ticks < nowTicks Then

                'Beep音をならす
                Win32.Beep(440, 100)

                ' Stepping from the previous target, not from now, keeps the beeps on a one-second
                ' grid.
                dtNextBeep = dtNextBeep.AddSeconds(1)

            End If

        End While

        'Beep音をならす  
        Win32.Beep(880, 1000)

        MessageBox.Show("10秒経過しました。")
    End Sub
End Class
