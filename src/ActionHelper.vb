Friend NotInheritable Class ActionHelper
End Class
