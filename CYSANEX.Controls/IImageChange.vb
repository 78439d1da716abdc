''' <summary>
''' An object with a preview image whose DataChanged tells that the image has changed.
''' </summary>
Public Interface IImageChange
    Inherits IMidRange.IGetBitmapBase, IDataChangeEvent
End Interface
