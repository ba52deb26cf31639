Option Explicit On
Option Strict On

Public Class frmError

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Shows the message under the caption title, with the details below it, until OK closes it.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal message As String, ByVal title As String, ByVal details As String, ByVal owner As IWin32Window) As DialogResult
        Me.Text = title
        Me.lblMessage.Text = message
        Me.txtDetails.Text = details
        Return Me.ShowDialog(owner)
    End Function

End Class
