' The start: does the Silverlight plug-in's part and no more.
Module Program
    Sub Main()
        Silverlight.Plugin.Run(New DocumentSpace.App())
    End Sub
End Module
