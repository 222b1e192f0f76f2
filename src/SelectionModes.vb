''' <summary>
''' How AdvancedFileSelector is shown: Regular collapses the list pane, Advanced shows it.
''' </summary>
Public Enum SelectionModes
    Regular = 0
    Advanced
End Enum
