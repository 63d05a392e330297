' Declares an empty editor class in the Algebra namespace, with no members.
Namespace Algebra
Public Class EquationsIEditor

End Class
End Namespace
