' Stand-in for Visual Basic's Beep (Microsoft.VisualBasic.Interaction.Beep): in the runtime that
' Debian's Mono ships it is an empty method, so the Message step's 10 s reminder made no sound.
' Standing in the program's own namespace, it is found before the imported runtime's, so Form1's
' Beep() calls bind here, and it rings the bell through the platform. Nothing else is replaced.
Namespace GPIB_Test2
    Public Module Bell
        Public Sub Beep()
            System.Console.Beep()
        End Sub
    End Module
End Namespace
