<TestFixture>
Public Class RepositoryTests

    ' Jobs 5 and 1: a new Standard repository reopens from its file with what was stored.
    <Test>
    Public Sub CreatedRepositoryReopensWithItsObjects()
        Using t As New TestRepository
            Dim f As RepositoryFolder = t.NewFolder("Kept folder")
            t.Repository.ReleaseDataSource()
            Dim reopened As Repository = StandardRepositoryFactory.OpenRepository(t.FileName)
            reopened.VerifyStructure()
            Assert.AreEqual("Kept folder", reopened.GetObject(f.Identifier).Description)
            reopened.ReleaseDataSource()
        End Using
    End Sub
End Class
