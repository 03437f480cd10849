Namespace CustomWordProblems
Partial Class WordProblemsTemplateEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn2 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn3 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn4 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents PanelItems As DevComponents.DotNetBar.PanelEx
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonObject1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonName As DevComponents.DotNetBar.ButtonX
    Friend WithEvents FlowLayoutTemplateTags As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutFormulaTags As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ButtonAddition As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonSubtraction As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonMultiplication As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonDivision As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonParenthesisLeft As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonParenthesisRight As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonPi As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonExponent As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TextBoxTemplate As ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl
    Friend WithEvents PanelTemplate As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents SuperTooltipButtons As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents SuperTooltip1 As ZallaLor.MathResourceStudio7.MySuperTooltip
    Friend WithEvents ButtonActivateAll As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PanelEx2 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ButtonCheckTemplate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonFixedValue As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonNameMale As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonNameFemale As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TextBoxFormula As ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl
    Friend WithEvents ButtonNumber As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PanelAnswerFormat As DevComponents.DotNetBar.PanelEx
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonAnswer As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TextBoxAnswer As ZallaLor.AYTRichTextBoxPrintControl.RichTextBoxControl
    Friend WithEvents PanelEx3 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ButtonAnswerObject1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAnswerName As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAnswerNameMale As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAnswerNameFemale As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonClear As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonBracketLeft As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonBracketRight As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
