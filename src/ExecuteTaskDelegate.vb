''' <summary>
''' An automated processing task with its own handler (see
''' AutomatedProcessing.GetAutomatedProcessDelegate); it returns True when the task succeeded.
''' </summary>
Public Delegate Function ExecuteTaskDelegate() As Boolean
