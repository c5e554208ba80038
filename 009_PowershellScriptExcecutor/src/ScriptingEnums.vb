''' <summary>
''' Trigger timing and the three script access levels.
''' </summary>
Public Enum EventTriggerType
    BeforeEvent
    AfterEvent
    ProcessWithManualStart
End Enum
Public Enum ScriptingLevels
    Low
    Medium
    High
    ''' <summary>
    ''' Aliases share values; All equals Low, not a combination.
    ''' </summary>
    LowAccess = Low
    Normal = Medium
    HighAccess = High
    All = Low
    Standard = Medium
    Advanced = High
End Enum
