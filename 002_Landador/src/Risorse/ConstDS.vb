Namespace Risorse
Partial Class ConstDS

End Class
End Namespace
