''' <summary>
''' The Fluke 5520 multifunction calibrator, which takes the 5500's output commands.
''' </summary>
Public Class Fluke5520
    Inherits Fluke5500

    Public Sub New(address As Byte)
        MyBase.New(address)
    End Sub
End Class
