' Declares the finder form's controls and an appointment database object as WithEvents fields, so
' methods with Handles clauses can respond to their events.
Option Strict Off
Option Explicit On
Namespace WinPIM
Partial Friend Class frmFinder
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdSum As System.Windows.Forms.Button
    Public WithEvents txtStatTag As System.Windows.Forms.TextBox
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cboStatField As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents cmdFindSubset As System.Windows.Forms.Button
    Public WithEvents chkAppend As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Dim makes this field private to the form, unlike the public control fields above.
    ''' </summary>
    Dim WithEvents AppointmentDB As WinPIM15.DBAppointment

End Class
End Namespace
