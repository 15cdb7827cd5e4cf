' Stand-in for the Office core library (office.dll, MsoTriState/MsoScaleFrom), written from how this code calls it.
' The code names these enums through Microsoft.Office.Interop.Office (PowerpointHelper's alias, Option Strict On),
' so they live there, and the PowerPoint stand-in takes exactly these types.
Namespace Microsoft.Office.Interop.Office

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
    End Enum

    Public Enum MsoScaleFrom
        msoScaleFromTopLeft = 0
    End Enum

End Namespace
