' Stand-in for ComponentOne's C1SuperTooltip label (not served here): a plain label, which is
' all AutoPrintProp's designers and code use of it.
Namespace C1.Win.C1SuperTooltip

    Public Class C1SuperLabel
        Inherits Label
    End Class

End Namespace
