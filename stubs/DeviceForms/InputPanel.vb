' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft keyboard of a Windows CE device.
' There is no such keyboard here: it only keeps the Enabled state that the program switches.
Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Public Property Enabled As Boolean

    End Class

End Namespace
