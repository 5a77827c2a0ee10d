Module modGlobal
    ''' <summary>The program's title, from the assembly's title; the chosen language may replace it.</summary>
    Public AppTitle As String = My.Application.Info.Title

    ''' <summary>Started with /select: the user picks one shortcut for another program.</summary>
    Public IsSelectMode As Boolean = My.Application.CommandLineArgs.Contains("/select")
End Module
