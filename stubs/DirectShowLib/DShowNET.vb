' Stand-in for the one name the program takes from the older DShowNET library: the class id of DirectShow's Sample
' Grabber filter (DShowNET.Clsid.SampleGrabber).

Namespace Global.DShowNET
    Public Class Clsid
        Public Shared ReadOnly SampleGrabber As Guid = New Guid("C1F400A0-3F08-11D3-9F0B-006008039E37")
    End Class
End Namespace
