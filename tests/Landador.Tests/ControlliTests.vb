Imports System.Windows.Forms
Imports Landador.Controlli
Imports Landador.RegularExpressions

Public Class ControlliTests

    <Fact>
    Public Sub RegExTextBox2_ValidoSePatternERange()
        ' The bounds are set as strings. A value that matches the RealNumber pattern must also lie
        ' inside them: 150 is over 100 and -1 is under 0, so both are rejected. The error text for
        ' 150 is expected to name the upper bound, and "5x" fails on the pattern alone.
        Using t As New RegExTextBox2 With {.RegExType = RegExp.Patterns.RealNumber, .MinValue = "0", .MaxValue = "100"}
            t.Text = "50"
            Assert.True(t.IsValid)
            t.Text = "150"
            Assert.False(t.IsValid)
            Assert.Contains("100", t.GetErrorMessage)
            t.Text = "-1"
            Assert.False(t.IsValid)
            t.Text = "5x"
            Assert.False(t.IsValid)
        End Using
        Using t As New RegExTextBox2 With {.RegExType = RegExp.Patterns.Identifier}
            t.Text = "Motore_1"
            Assert.True(t.IsValid)
            t.Text = "Motore 1"
            Assert.False(t.IsValid)
            ' A 33-character identifier must be rejected even though every character is allowed,
            ' so a length limit sits below 33.
            t.Text = New String("a"c, 33)
            Assert.False(t.IsValid)
        End Using
    End Sub

    <Fact>
    Public Sub RegExTextBox2_HostNameAccettaIndirizziIPv4ENomiConPunti()
        Using t As New RegExTextBox2 With {.RegExType = RegExp.Patterns.HostName}
            ' Besides dotted IPv4 addresses and dotted names, a single label and a UNC share path
            ' are both expected to pass.
            For Each host As String In {"192.168.0.10", "127.0.0.1", "plc.example.lan", "plc", "\\server\share"}
                t.Text = host
                Assert.True(t.IsValid, host)
            Next
            ' The rejects are an octet over 255, an address with only three parts, an empty label
            ' between dots, and a space.
            For Each host As String In {"256.0.0.1", "10.0.0", "plc..lan", "plc lan"}
                t.Text = host
                Assert.False(t.IsValid, host)
            Next
        End Using
        Assert.Contains("192.168.0.10", RegExp.GetErrorMessage(RegExp.Patterns.HostName))
        ' Setting the resource culture to English switches the message language. The Finally block
        ' resets it to Nothing so that later tests see the default culture again.
        Risorse.TestiCommon.Culture = New Globalization.CultureInfo("en")
        Try
            Assert.StartsWith("Enter a host name", RegExp.GetErrorMessage(RegExp.Patterns.HostName))
        Finally
            Risorse.TestiCommon.Culture = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub NavigationBar_AbilitaOkApplicaENavigazione()
        Using nb As New NavigationBar
            ' The expected arrays follow the order of statoBottoni: First, Previous, Next, Last,
            ' OK, Apply. At index 0 of 3 only the backward buttons go off, at index 2 only the
            ' forward ones, and the fourth argument drives Apply alone.
            nb.UpdateNavButtons(0, 3, True, False)
            Assert.Equal({False, False, True, True, True, False}, statoBottoni(nb))
            nb.UpdateNavButtons(2, 3, True, True)
            Assert.Equal({True, True, False, False, True, True}, statoBottoni(nb))
            ' With the third argument False every button is expected off, even though the fourth
            ' is True.
            nb.UpdateNavButtons(1, 3, False, True)
            Assert.Equal({False, False, False, False, False, False}, statoBottoni(nb))
            ' Elemento nuovo (index -1): niente navigazione.
            nb.UpdateNavButtons(-1, 3, True, True)
            Assert.Equal({False, False, False, False, True, True}, statoBottoni(nb))
        End Using
    End Sub

    Private Shared Function statoBottoni(ByVal nb As NavigationBar) As Boolean()
        Return {nb.btnFirst.Enabled, nb.btnPrevious.Enabled, nb.btnNext.Enabled, nb.btnLast.Enabled, nb.btnOK.Enabled, nb.btnApply.Enabled}
    End Function

    <Fact>
    Public Sub NavigationBar_BottoniSollevanoEventiEScroll()
        ' The bar sits on a shown form because Button.PerformClick does nothing on a control that
        ' cannot be selected.
        Using f As New Form, nb As New NavigationBar
            f.Controls.Add(nb)
            f.Show()
            Dim applica As Integer
            Dim scroll As New List(Of NavigationBar.PerformScrollType)
            AddHandler nb.ButtonApplyClick, Sub(s, e) applica += 1
            ' PerformScroll is a delegate, not an event, so it is assigned rather than handled.
            ' Each scroll kind is recorded in call order.
            nb.PerformScroll = Sub(tipo) scroll.Add(tipo)
            ' Index 1 of 3 enables both Next and First. At index 0, First would be disabled and
            ' its click would be lost.
            nb.UpdateNavButtons(1, 3, True, True)
            nb.btnApply.PerformClick()
            nb.btnNext.PerformClick()
            nb.btnFirst.PerformClick()
            Assert.Equal(1, applica)
            ' The Apply click only raises ButtonApplyClick and must not reach PerformScroll. The
            ' enum names are joined with commas.
            Assert.Equal("Next,First", String.Join(",", scroll))
        End Using
    End Sub

    <Fact>
    Public Sub SyncTimer_ScattaAiSecondiEsatti()
        Using t As New SyncTimer
            Dim segnali As New List(Of DateTime)
            ' Elapsed can be raised off the test thread, so the list is locked while it is
            ' written.
            AddHandler t.Elapsed, Sub(s, e)
                                      SyncLock segnali
                                          segnali.Add(e.SignalTime)
                                      End SyncLock
                                  End Sub
            t.Interval = SyncTimer.Intervals.i1sec
            t.Start()
            ' The four-second limit turns a timer that never fires into a failed assert instead of
            ' a hang.
            Dim limite As DateTime = DateTime.Now.AddSeconds(4)
            Do While segnali.Count < 2 AndAlso DateTime.Now < limite
                Threading.Thread.Sleep(50)
            Loop
            t.Stop()
            Assert.True(segnali.Count >= 2)
            ' Each SignalTime must fall on a whole second: its Ticks modulo TicksPerSecond
            ' (10,000,000) is 0, as for 12:00:05.000.
            Assert.All(segnali, Sub(d) Assert.Equal(0L, d.Ticks Mod TimeSpan.TicksPerSecond))
            Assert.Equal(TimeSpan.FromSeconds(1), segnali(1) - segnali(0))
        End Using
    End Sub

End Class
