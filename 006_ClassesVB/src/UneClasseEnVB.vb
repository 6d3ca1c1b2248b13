' Derives from UneClasseEnCpp, exposing the inherited sPrenom field through an Object-typed
' property.
Imports ClassesCPP

Public Class UneClasseEnVB
    Inherits UneClasseEnCpp

    Public Property Prenom() As Object
        Get
            Return sPrenom
        End Get
        Set(ByVal Value As Object)
            ' CStr throws if Value cannot convert to String.
            sPrenom = CStr(Value)
        End Set
    End Property

    Public Sub New(ByVal Nom As String, ByVal Prenom As String)
        MyBase.new(Nom)
        Me.sPrenom = Prenom
    End Sub
End Class
