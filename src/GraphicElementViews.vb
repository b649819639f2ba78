''' <summary>
''' The views NavigationVM shows in the Graphic Elements window: each lists its own library folder
''' as its own item view-model.
''' </summary>
Public Class Icons
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New IconsVM(name, image, 0, filePath, "Icons"))
    End Sub
End Class

Public Class Flags
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New FlagsVM(name, image, filePath, 0, filePath, "Flags"))
    End Sub
End Class

Public Class WorldMap
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New WorldMapVM(name, image, 0, filePath, "WorldMap"))
    End Sub
End Class

Public Class Freepik
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New FreepikVM(name, image, filePath))
    End Sub
End Class

Public Class Templates
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New TemplateVM(name, image, True) With {.ObjectName = filePath, .FilePath = IO.Path.ChangeExtension(filePath, ".pptx")})
    End Sub

    ''' <summary>
    ''' A template's slides come from the deck of the same name beside its image and go after the
    ''' current slide.
    ''' </summary>
    Protected Overrides Sub InsertItem(item As Object, app As PowerPoint.Application)
        app.ActivePresentation.Slides.InsertFromFile(item.FilePath, app.ActiveWindow.View.Slide.SlideIndex)
    End Sub
End Class

Public Class CustomIcon
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New CustomIconVM(name, image, filePath, "CustomIcon", 0, filePath))
        ShowDelete()
    End Sub
End Class

Public Class CustomFlags
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New CustomFlagsVM(name, image, filePath, 0, filePath, "CustomFlags"))
        ShowDelete()
    End Sub
End Class

Public Class CustomWorldMap
    Inherits GraphicLibraryView
    Public Sub New()
        LoadItems(Function(name, filePath, image) New CustomWorldMapVM(name, image, 0, filePath, "CustomWorldMap"))
        ShowDelete()
    End Sub
End Class
