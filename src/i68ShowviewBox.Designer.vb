Partial Class i68ShowviewBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTitle As i68Label
    Friend WithEvents rtbShow As New i68RichTextBox
    Friend WithEvents pnlShow As Panel
    Friend WithEvents brwShow As WebBrowser
    Friend WithEvents btnStop As i68Button
    Friend WithEvents barScroll As HScrollBar

End Class
