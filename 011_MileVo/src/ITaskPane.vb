''' <summary>
''' Declares the loading and setup steps a task pane implementation must provide.
''' </summary>
Public Interface ITaskPane

    Sub LoadTaskPane()

    Sub LoadDefaultSettings()

    Sub PopulateComboBoxes()

    Sub LoadColorPickers()

    Sub LoadBackgroundColor()

End Interface
