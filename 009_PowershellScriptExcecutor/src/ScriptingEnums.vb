Public Enum EventTriggerType
    BeforeEvent
    AfterEvent
End Enum
''' <summary>
''' Values follow declaration order, Low 0 to High 2, so reordering changes comparisons.
''' </summary>
Public Enum ScriptingLevels
    Low
    Medium
    High
End Enum
