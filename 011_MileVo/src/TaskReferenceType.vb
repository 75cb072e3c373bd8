''' <summary>
''' Members carry no explicit values, so Baseline is 0, Deadline 1, Other 2.
''' </summary>
Public Enum TaskReferenceType
  Baseline
  Deadline
  Other
End Enum
