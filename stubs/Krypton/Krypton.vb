' Stand-in for the Krypton Toolkit, a theme renderer that no registry here serves. It holds only
' what Lyric Grabr uses and draws nothing of its own: the forms look like plain Windows Forms.
Public Class KryptonForm
    Inherits Form
End Class

Public Enum PaletteModeManager
    Office2010Black
End Enum

Public Class KryptonManager
    Inherits Component

    Public Property GlobalPaletteMode As PaletteModeManager

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub
End Class
