Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Shared across the whole add-in; both properties are Nothing until something assigns them.
''' </summary>
Module StyleLibraryStore
    ''' <summary>
    ''' Holds the entire style library in memory for the current session.
    ''' This includes fonts, footnotes, slide references, and layout rules.
    ''' </summary>
    Public Property GlobalStyleLibrary As Dictionary(Of String, Object)


    Public Property ReferencePresentation As Microsoft.Office.Interop.PowerPoint.Presentation

End Module
