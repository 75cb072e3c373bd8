''' <summary>
''' Lists the completed legend kinds, numbered 5 to 7 like DefaultLegendType's matching members.
''' </summary>
Public Enum CompleteLegendType
    TaskComplete = 5
    SummaryComplete = 6
    MilestoneComplete = 7
End Enum
