''' <summary>
''' Background of a template (NVTemplate.BackGroundType): 0 gradient, 1 full-screen image,
''' 2 tiled texture.
''' </summary>
Public Enum TemplateBackgroundTypes As Integer
    Gradient = 0
    FullScreenBmp = 1
    TinyTexture = 2
End Enum
