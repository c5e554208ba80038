''' <summary>
''' Lists the hooks a message processor can name in MethodsToCall; most values match an
''' IMessageProcessor member by name.
''' </summary>
Public Enum CallableMethods
    AllowCopy
    ModifySourceMessage
    ModifyTargetMessage
    AddMessageToSource
    AddMessageToTarget
    ExtractMessage
    DeleteSourceMessage
    ModifySourceFolder
    ModifyTargetFolder
    InitializeSource
    InitializeTarget
    InitSourceMapiStoreData
    InitTargetMapiStoreData
    PostMessageCopy
End Enum
