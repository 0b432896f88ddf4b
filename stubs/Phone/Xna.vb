' Stands in for the Windows Phone platform: XNA's dispatcher, game timer and sound effects. There is
' no sound device, so a sound that plays prints its length and sample rate.
Imports System.IO

Namespace Microsoft.Xna.Framework

    Public NotInheritable Class FrameworkDispatcher
        ' Sounds play at once here, so nothing waits to be pumped.
        Public Shared Sub Update()
        End Sub
    End Class

    Public Class GameTimerEventArgs
        Inherits EventArgs
    End Class

    Public Class GameTimer
        Public Property UpdateInterval As TimeSpan
        Public Event Update As EventHandler(Of GameTimerEventArgs)
        Private running As Boolean

        ' Raises Update once each interval on the thread that started it, until Stop.
        Public Async Sub Start()
            running = True
            Do
                Await Task.Delay(UpdateInterval)
                RaiseEvent Update(Me, New GameTimerEventArgs)
            Loop While running
        End Sub

        Public Sub [Stop]()
            running = False
        End Sub
    End Class

End Namespace

Namespace Microsoft.Xna.Framework.Audio

    Public Class SoundEffect
        Private duration As TimeSpan
        Private sampleRate As Integer

        ' Reads a PCM WAV file: "RIFF", "WAVE", then chunks, among them "fmt " and "data".
        Public Shared Function FromStream(stream As Stream) As SoundEffect
            Dim reader As New BinaryReader(stream)
            Dim header = Text.Encoding.ASCII.GetString(reader.ReadBytes(12))
            If Not header.StartsWith("RIFF") OrElse Not header.EndsWith("WAVE") Then Throw New ArgumentException("Not a WAV stream.")
            Dim sound As New SoundEffect, pcm As Boolean, bytesPerSecond As Integer
            Do
                Dim id = Text.Encoding.ASCII.GetString(reader.ReadBytes(4)), size = reader.ReadInt32()
                If id = "fmt " Then
                    pcm = reader.ReadInt16() = 1
                    reader.ReadInt16()
                    sound.sampleRate = reader.ReadInt32()
                    bytesPerSecond = reader.ReadInt32()
                    reader.ReadBytes(size - 12)
                ElseIf id <> "data" Then
                    reader.ReadBytes(size + (size And 1))
                ElseIf pcm Then
                    sound.duration = TimeSpan.FromSeconds(size / bytesPerSecond)
                    Return sound
                Else
                    Throw New ArgumentException("Not a PCM WAV stream.")
                End If
            Loop
        End Function

        Public Function Play() As Boolean
            Console.WriteLine("[SoundEffect] {0:0.00} s, {1} Hz", duration.TotalSeconds, sampleRate)
            Return True
        End Function
    End Class

End Namespace
