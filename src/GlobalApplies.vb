''' <summary>
''' Holds Boolean flags, one per named part of exercise sets, design elements and answer sections.
''' Neither class has any logic, so every flag starts False and callers set and read each one
''' directly.
''' </summary>
Public Class GlobalFontApplies
    Public Property ExerciseSets_Questions As Boolean
    Public Property ExerciseSets_Title As Boolean
    Public Property ExerciseSets_Numbering As Boolean
    Public Property ExerciseSets_Instructions As Boolean
    Public Property ExerciseSets_AnswerBanks As Boolean
    ''' <summary>
    ''' This single Grids flag matches three color flags: GridLabels, GridLines and GraphLines.
    ''' </summary>
    Public Property ExerciseSets_Grids As Boolean
    Public Property DesignElements_Titles As Boolean
    Public Property DesignElements_TextBlocks As Boolean
    Public Property DesignElements_Epigraphs As Boolean
    ''' <summary>
    ''' The font flags spell this group TitleGroups, while the color class spells it TitleGroup, so
    ''' code pairing the two classes by name must map them.
    ''' </summary>
    Public Property DesignElements_TitleGroups_Fields As Boolean
    Public Property DesignElements_TitleGroups_Title As Boolean
    Public Property DesignElements_TitleGroups_Epigraph As Boolean
    Public Property DesignElements_TitleGroups_Instructions As Boolean
    Public Property DesignElements_NumberFractionLines As Boolean
    Public Property AnswerSections_Title As Boolean
    Public Property AnswerSections_SubTitles As Boolean
    Public Property AnswerSections_Numbering As Boolean
    Public Property AnswerSections_Answers As Boolean

End Class

''' <summary>
''' Follows the font flags, but splits grids into three flags and adds a flag for number fraction
''' line labels.
''' </summary>
Public Class GlobalColorApplies
    Public Property ExerciseSets_Questions As Boolean
    Public Property ExerciseSets_AnswerBanks As Boolean
    Public Property ExerciseSets_Numbering As Boolean
    Public Property ExerciseSets_Instructions As Boolean
    Public Property ExerciseSets_Title As Boolean
    Public Property ExerciseSets_GridLabels As Boolean
    Public Property ExerciseSets_GridLines As Boolean
    Public Property ExerciseSets_GraphLines As Boolean

    Public Property DesignElements_Titles As Boolean
    Public Property DesignElements_TextBlocks As Boolean
    Public Property DesignElements_Epigraphs As Boolean
    Public Property DesignElements_TitleGroup_Fields As Boolean
    Public Property DesignElements_TitleGroup_Title As Boolean
    Public Property DesignElements_TitleGroup_Epigraph As Boolean
    Public Property DesignElements_TitleGroup_Instructions As Boolean
    Public Property DesignElements_NumberFractionLines As Boolean
    Public Property DesignElements_NumberFractionLineLabels As Boolean
    Public Property AnswerSections_Title As Boolean
    Public Property AnswerSections_SubTitles As Boolean
    Public Property AnswerSections_Numbering As Boolean
    Public Property AnswerSections_Answers As Boolean

End Class
