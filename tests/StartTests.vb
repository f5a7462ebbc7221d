Imports System.Xml

Public Class StartTests

    ''' <summary>
    ''' Every on… or get… attribute in the explorer ribbon XML must name a public Ribbon1 method,
    ''' eight distinct ones in all. The three image callbacks must return an Image, and
    ''' IsModVertriebActiv must follow the stored ModVertrieb value.
    ''' </summary>
    <Fact>
    Public Sub HostLoadsRibbonWhoseCallbacksAnswer()
        Dim ui As New XmlDocument()
        ui.LoadXml(Ribbon.GetCustomUI("Microsoft.Outlook.Explorer"))
        Dim callbacks = ui.SelectNodes("//@*[starts-with(name(), 'on') or starts-with(name(), 'get')]").Cast(Of XmlAttribute)()
        Assert.Equal(8, callbacks.Select(Function(a) a.Value).Distinct().Count())
        Assert.All(callbacks, Sub(a) Assert.NotNull(GetType(Ribbon1).GetMethod(a.Value)))
        For Each image In {"GetImageTicket", "GetImageProcess", "GetImageQuametec"}
            Assert.IsAssignableFrom(Of Drawing.Image)(GetType(Ribbon1).GetMethod(image).Invoke(Ribbon, {Nothing}))
        Next
        StoreSettings("ModVertrieb", "True")
        Assert.True(Ribbon.IsModVertriebActiv(Nothing))
        StoreSettings("ModVertrieb", "False")
        Assert.False(Ribbon.IsModVertriebActiv(Nothing))
    End Sub
End Class
