''' <summary>
''' Marks a completion list item as incomplete, the current one, or complete.
''' </summary>
Public Enum CompletionListItemState
 Incomplete
 Current
 Complete
End Enum
