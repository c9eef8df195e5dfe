Option Explicit On 
Option Strict On

Public Class Counter
    ''' <summary>
    ''' Blocks the calling thread for ten seconds, beeping once per elapsed second, then gives a
    ''' long, higher beep and shows a message.
    ''' </summary>
    Public Sub Count()
        Dim elapsed As DateTime
        Dim tmpTick As DateTime
        Dim startTick As Long

        tmpTick = DateTime.Now
        elapsed = tmpTick.AddSeconds(10)
        tmpTick = tmpTick.AddSeconds(1)

        While True

            startTick = DateTime.Now.Ticks
            If elapsed.Ticks < startTick Then
                Exit While
            End If

            If tmpTick.Ticks < startTick Then

                'Beep音をならす
                Win32.Beep(440, 100)

                ' Stepping from the previous mark, not from now, keeps beeps on the one-second
                ' grid.
                tmpTick = tmpTick.AddSeconds(1)

            End If

        End While

        'Beep音をならす  
        Win32.Beep(880, 1000)

        MessageBox.Show("10秒経過しました。")
    End Sub
End Class
