''' <summary>
''' The term box hosted in the Account drop-down; Form1 reads and fills UCaccountBox.
''' </summary>
Public Class UserControl1

End Class
