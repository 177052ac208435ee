Partial Class i68DialogBox

    Friend WithEvents lblTitle As i68Label
    Friend WithEvents btnOk As i68Button
    Friend WithEvents btnCancel As i68Button

End Class
