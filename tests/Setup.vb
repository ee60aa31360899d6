''' <summary>What Sub Main does before any screen: the Jet stand-in and MyApp.</summary>
<SetUpFixture>
Public Class Setup

    <OneTimeSetUp>
    Public Sub Avvio()
        Global.Statistiche.Stubs.Jet.JetStandIn.Register()
        MyApp.Initialize()
    End Sub

End Class
