#Region "Progress DialogView Setting/Raising Structures/Enums"

''' <summary>
''' Delegate for handling Events from Therapy
''' </summary>
Public Delegate Sub ProgressViewCommentChangingDelegate(ByVal Comment As String)
''' <summary>
''' Delegate for handling Events from Therapy
''' </summary>
Public Delegate Sub ProgressViewSetDelegate(ByVal HeadlineText As String, ByVal CommentText As String, ByVal max As Integer, ByVal BtnCancelText As String, ByVal ShowCancelButton As Boolean)
''' <summary>
''' Delegate for handling Events from Therapy
''' </summary>
Public Delegate Sub ProgressViewShowDelegate()
''' <summary>
''' Delegate for handling Events from Therapy
''' </summary>
Public Delegate Sub ProgressViewRaisingDelegate()
''' <summary>
''' Delegate for handling Events from Therapy
''' </summary>
Public Delegate Sub ProgressViewRaisingWithInfoDelegate(ByVal PortIndex As Integer)
''' <summary>
''' Delegate for handling Events from Therapy
''' </summary>
Public Delegate Sub ProgressViewRaiseToMaxDelegate()
''' <summary>
''' Delegate for handling Events from Therapy
''' </summary>
Public Delegate Sub ProgressViewClosingDelegate()
#End Region
