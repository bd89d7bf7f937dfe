<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class XmlSettingsTests

    <Fact>
    Public Sub InvalidXmlFileGivesGeneralApplicationException()
        Dim path As String = IO.Path.GetTempFileName()
        ' The root and ComPort elements are never closed, so parsing fails; Assert.Throws demands
        ' exactly GeneralApplicationException, not a subclass.
        File.WriteAllText(path, "<RS232XmlHelperClass><ComPort>x")
        Assert.Throws(Of CAT.SerCom.RS232Exception.GeneralApplicationException)(Function() CAT.XML.ObjectXMLSerializer.Load(New CAT.SerCom.RS232XmlHelperClass(), path))
    End Sub

End Class
