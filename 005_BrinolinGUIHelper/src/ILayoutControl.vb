''' <summary>
''' Implementers expose a settable Maximized flag and a read-only Dragging flag.
''' </summary>
Public Interface ILayoutControl
    Property Maximized() As Boolean
    ReadOnly Property Dragging() As Boolean
End Interface
