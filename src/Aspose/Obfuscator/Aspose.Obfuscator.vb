' Defines an attribute that carries one text value, which the constructor sets and property a
' reads or replaces.
Namespace Aspose.Obfuscator
Public Class Watermark
    Inherits Attribute
    Private watermarkText As String

    Public Sub New(ByVal text As String)
        watermarkText = text
    End Sub

    Public Overridable Property a() As String
        Get
            Return watermarkText
        End Get
        Set(ByVal Value As String)
            watermarkText = Value
        End Set
    End Property
End Class
End Namespace
