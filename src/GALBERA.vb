''' <summary>
''' Starts the program by running the main form's message loop until that form closes.
''' </summary>
Module GALBERA

    Public Sub Main()
        Application.Run(New GALBERA_Main())
    End Sub


End Module
