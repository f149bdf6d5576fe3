' Stand-in for the maker's portal-automation plug-in WebtelPostActivity.PostActivity (not to be had): the same
' plug-in under its other brand name. It inherits the Brasatia class, as the program assigns it to fields of
' that type; behaviour and data folder are in PostActivity.vb.
Namespace WebtelPostActivity
    Public Class PostActivity
        Inherits BrasatiaPostActivity.PostActivity

        Public Sub New(controlName As String, className As String, product As String)
            MyBase.New(controlName, className, product)
        End Sub
    End Class
End Namespace
