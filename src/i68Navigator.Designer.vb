Partial Class i68Navigator
    Inherits System.Windows.Forms.UserControl

    Public WithEvents leftarrowButton As i68DarkArrowButton
    Public WithEvents rightarrowButton As i68DarkArrowButton
    Public WithEvents objectButton1 As i68RadioButton
    Public WithEvents objectButton2 As i68RadioButton
    Public WithEvents objectButton3 As i68RadioButton
    Public WithEvents objectButton4 As i68RadioButton
    Public WithEvents objectButton5 As i68RadioButton
    Public WithEvents allButton As i68TrioButton

End Class
