' Declares a read-only Rectangle property reporting an implementer's data area.
Imports System.Drawing

Public Interface IDataRectangle
    ReadOnly Property DataRectangle() As Rectangle
End Interface
