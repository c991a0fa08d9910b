''' <summary>
''' Holds StopFlag, a shared Boolean that starts False until Form2's button sets it.
''' </summary>
Module Module1
    Public StopFlag As Boolean
End Module
