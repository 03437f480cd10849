Imports System.Windows.Forms

Namespace ConsumerMath
    ''' <summary>Edits the amount of one money-in-words exercise.</summary>
    Public Class MoneyInWordsEditor
        Public Sub New()
            InitializeComponent()
            Dim defaultFont As Font = SystemFonts.MessageBoxFont
            Me.Font = New Font(defaultFont.Name, 9, defaultFont.Style)
        End Sub

        Private Sub MoneyInWordsEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
            TextBox1.Focus()
            TextBox1.SelectAll()
        End Sub

        ''' <summary>On OK the amount must be a number that is not negative, with at most two decimal places.</summary>
        Private Sub MoneyInWordsEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            If DialogResult <> DialogResult.OK Then Return
            Dim amount As Decimal
            If Not Decimal.TryParse(TextBox1.Text.Trim, amount) OrElse amount < 0 OrElse Decimal.Round(amount, 2) <> amount Then
                Utilities.ShowWarningMessage(Me, "Enter an amount that is not negative and has at most two decimal places.")
                TextBox1.Focus()
                e.Cancel = True
            End If
        End Sub
    End Class
End Namespace
