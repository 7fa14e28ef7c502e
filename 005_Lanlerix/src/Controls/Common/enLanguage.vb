' Two language choices, Polish and English, for code that takes an enLanguage.
Namespace Controls.Common
    Public Enum enLanguage
        Polski
        English
    End Enum
End Namespace
