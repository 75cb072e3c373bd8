''' <summary>
''' Numbers all seven legend kinds from 1; members 5 to 7 equal CompleteLegendType's values.
''' </summary>
Public Enum DefaultLegendType
    Task = 1
    Summary = 2
    Milestone = 3
    Timeline = 4
    TaskComplete = 5
    SummaryComplete = 6
    MilestoneComplete = 7
End Enum
