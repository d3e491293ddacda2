' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft keyboard of the Pocket PC. This
' machine has none: it is a plain control, so that a form can hold one and clsSystemFunctions can
' read its Enabled and Height.
Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Inherits System.Windows.Forms.Control
    End Class
End Namespace
