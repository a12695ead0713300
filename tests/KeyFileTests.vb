Imports System.IO

Public Class KeyFileTests
    ''' <summary>No valid key is made here: each one is refused, and the compiled-in dates stay.</summary>
    <Fact>
    Public Sub MissingOrMalformedKeyLeavesTheCompiledInDates()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "rnosi-key")).FullName
        Rnosi.Nosi_main.PgPath = folder
        File.Delete(Path.Combine(folder, "kufuiboto.dat"))
        Assert.False(Rnosi.Nosi_main.Restriction())
        ' Seven letters; then eight whose check letter should be "A".
        For Each key As String In {"ABCDEFG", """AAAAAAAC"""}
            File.WriteAllText(Path.Combine(folder, "kufuiboto.dat"), key)
            Assert.False(Rnosi.Nosi_main.Restriction())
        Next
        Assert.Equal(#5/31/2024#, Rnosi.Nosi_main.VersionKigen)
        Assert.Equal(#8/31/2022#, Rnosi.Nosi_main.TrialKigen)
        Assert.Equal(#5/31/2028#, Rnosi.Nosi_main.SupportKigen)
        Assert.Equal(0, Rnosi.Nosi_main.RestrictMode)
    End Sub
End Class
