Namespace My.Resources
    ' The program's resources. The strings are plain text; each image is a blank placeholder of its icon size.
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Friend ReadOnly Property LabelSpace As String = " "
        Friend ReadOnly Property InstructionsAddition As String = "Find the sum."
        Friend ReadOnly Property InstructionsCompleteGraph As String = "Complete the graph."
        Friend ReadOnly Property InstructionsDivision As String = "Find the quotient."
        Friend ReadOnly Property InstructionsMultiplication As String = "Find the product."
        Friend ReadOnly Property InstructionsSubtraction As String = "Find the difference."
        Friend ReadOnly Property LabelArea As String = "Area ="
        Friend ReadOnly Property LabelPerimeter As String = "Perimeter ="
        Friend ReadOnly Property LabelSide As String = "Side"
        Friend ReadOnly Property MessageDesignGroupCannotBeOpened As String = "The design group cannot be opened."
        Friend ReadOnly Property MessageDocumentFileCannotBeOpened As String = "The document file cannot be opened."
        Friend ReadOnly Property MessageDuplicateExercises As String = "Some activities could not generate enough different exercises and show duplicates:"
        Friend ReadOnly Property MessageInvalidCharacter As String = "The entry holds a character that is not allowed."
        Friend ReadOnly Property MessageNoItemsToSave As String = "There are no items to save."
        Friend ReadOnly Property MessageNotValidNumber As String = "The entry is not a valid number."
        Friend ReadOnly Property MessageNumberCannotBeGreaterThan As String = "The number cannot be greater than"
        Friend ReadOnly Property MessagePrintError As String = "The document could not be printed."
        Friend ReadOnly Property MessageSaveChangesToCollection As String = "Save the changes to this collection?"
        Friend ReadOnly Property MessageSelectAtLeastOneItem As String = "Select at least one item."
        Friend ReadOnly Property MessageXMLWarning As String = "This file is written by the program. Do not edit it by hand."
        Friend ReadOnly Property NumericValue0 As String = "0"
        Friend ReadOnly Property NumericValue1 As String = "1"
        Friend ReadOnly Property SymbolAddition As String = "+"
        Friend ReadOnly Property SymbolColon As String = ":"
        Friend ReadOnly Property SymbolCurrencyCent As String = "¢"
        Friend ReadOnly Property SymbolCurrencyDollar As String = "$"
        Friend ReadOnly Property SymbolCurrencyEuro As String = "€"
        Friend ReadOnly Property SymbolCurrencyPound As String = "£"
        Friend ReadOnly Property SymbolDivision As String = "÷"
        Friend ReadOnly Property SymbolEquivalent As String = "="
        Friend ReadOnly Property SymbolMultiplication As String = "×"
        Friend ReadOnly Property SymbolMultiplicationDot As String = "·"
        Friend ReadOnly Property SymbolNumber As String = "#"
        Friend ReadOnly Property SymbolOf As String = "of"
        Friend ReadOnly Property SymbolPercent As String = "%"
        Friend ReadOnly Property SymbolQuestionMark As String = "?"
        Friend ReadOnly Property SymbolSolidus As String = "/"
        Friend ReadOnly Property SymbolSubtraction As String = "−"
        Friend ReadOnly Property TextCompanyEmail As String = "support@localhost"
        Friend ReadOnly Property TextCompanyWebsite As String = "http://localhost/"
        Friend ReadOnly Property TimeAm As String = "AM"
        Friend ReadOnly Property TimePm As String = "PM"

        ' A blank image at 96 dpi, as a saved picture has; libgdiplus gives a new bitmap none.
        Private Function Placeholder(width As Integer, height As Integer) As Bitmap
            Placeholder = New Bitmap(width, height)
            Placeholder.SetResolution(96, 96)
        End Function

        Friend ReadOnly Property Addition As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Arrow_Right_Blue_24x24_scale_100 As Bitmap
            Get
                Return Placeholder(24, 24)
            End Get
        End Property
        Friend ReadOnly Property BadImage As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Book_Green32 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Clear_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Collapse_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Coloring1 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Copy16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Copy_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Cut16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Cut_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property DB_First_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property DB_Last_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property DB_Next_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property DB_Previous_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property DefaultHeaderImage As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property DefaultPicture As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Delete_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Delete_Red16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Document_Green_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Document_Green_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Ellipsis2 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Execute16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property ExecuteAll16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Expand_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Folder_Open_2_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Folder_Open_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Font As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Help_24x24_scale_100 As Bitmap
            Get
                Return Placeholder(24, 24)
            End Get
        End Property
        Friend ReadOnly Property Image As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property ImageEditorBackgroundDarkGrey As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property ImageEditorBackgroundGreen As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property ImageEditorBackgroundLavender As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property ImageEditorBackgroundLightGrey As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property ImageEditorBackgroundRose As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property LocalHelpHot As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property MagicDistiller32 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Paste16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Paste_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Plus_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Print161 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Print_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Print_View_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Redo16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Redo_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Row_Delete_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Row_Delete_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Row_Insert_Above_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Save161 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property SaveAs16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Save_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Save_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Save_As_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Save_As_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Save_As_Template16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Settings_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Shuffle_2_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Spell_Check As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Spell_Check16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Spell_Check_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Synchronise_32x32_blue As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Table_Edit_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Thesaurus16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Thesaurus_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property TickGreen16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property TickRed16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Tick_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Tick_32x32_scale_100 As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property Undo16 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property Undo_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property dbTable_Download_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property dbTable_Import_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property dbTable_Publish_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property dbTable_Save_16x16_scale_100 As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property
        Friend ReadOnly Property division As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property graphprogressionarc As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property graphprogressionascend As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property graphprogressiondescend As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property graphprogressionrandom As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property graphprogressionreversearc As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property greendisk As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property imageForCustomQuestion As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property info As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property localhelp As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property logo As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property reddisk As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
        Friend ReadOnly Property ImageError As Bitmap
            Get
                Return Placeholder(32, 32)
            End Get
        End Property
    End Module
End Namespace
