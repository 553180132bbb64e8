' Stand-in for the Pocket PC soft keyboard (Microsoft.WindowsCE.Forms.InputPanel). There is no such
' device here: a plain component whose Enabled can be set.
Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Public Property Enabled As Boolean
    End Class

End Namespace
