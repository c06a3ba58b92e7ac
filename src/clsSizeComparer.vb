'Ordonne les textes "123 Ko" de la colonne des tailles selon leur nombre
Public Class clsSizeComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return Val(CStr(x)).CompareTo(Val(CStr(y)))
    End Function

End Class
