' Entry point that runs the message loop on a new GALBERA_Main form.
Option Explicit On
Option Strict On

Module GALBERA

    Sub Main()

        Application.Run(New GALBERA_Main)

    End Sub

End Module
