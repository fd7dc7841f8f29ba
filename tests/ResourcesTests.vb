Imports System.Reflection

Public Class ResourcesTests

    <Fact>
    Public Sub C1_CadaRecursoDeMyResourcesExiste()
        Dim recursos As Type = GetType(Global.AutoUpdater.My.Resources.Resources)
        ' ResourceManager and Culture are infrastructure properties rather than resources, so they
        ' are excluded.
        Dim propiedades = recursos.GetProperties(BindingFlags.Public Or BindingFlags.Static).Where(Function(p) p.Name <> "ResourceManager" AndAlso p.Name <> "Culture").ToList()

        ' Assert.IsType fails on Nothing, so every resource must load and match its declared type.
        Assert.All(propiedades, Sub(p) Assert.IsType(p.PropertyType, p.GetValue(Nothing)))
        Assert.IsType(Of Bitmap)(Global.AutoUpdater.My.Resources.btn_close)
        Assert.IsType(Of Icon)(Global.AutoUpdater.My.Resources.l2)
        Assert.StartsWith("Consejo", Global.AutoUpdater.My.Resources.tips_es)
    End Sub
End Class
