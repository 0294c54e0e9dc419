' Exposes a combo box, timer and dataset publicly, declared WithEvents so Handles clauses can bind
' their events.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboBox_Com As System.Windows.Forms.ComboBox
    Public WithEvents Timer_Monitor As System.Windows.Forms.Timer
    Public WithEvents DataSet1 As System.Data.DataSet
End Class
