' Declares the controls of a paged layout: a label for each of eight pages and picture boxes for
' pages two to seven, with page four holding three. The constructor only runs the base
' constructor.
Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<CLSCompliant(False)> _
Public Class Introduction
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
	End Sub
	''' <summary>
	''' WithEvents lets Handles clauses elsewhere in the class attach to these controls, and Friend
	''' exposes them to the rest of the assembly.
	''' </summary>
	Friend WithEvents LabelPage1 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage2 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage2 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage3 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage3 As System.Windows.Forms.Label
	''' <summary>
	''' Page four is the only page with more than one picture box.
	''' </summary>
	Friend WithEvents PictureBoxPage4a As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage4 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage5 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage5 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage6 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage6 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage7 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage7 As System.Windows.Forms.Label
	Friend WithEvents LabelPage8 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage4c As System.Windows.Forms.PictureBox
	Friend WithEvents PictureBoxPage4b As System.Windows.Forms.PictureBox
#End Region 
End Class
