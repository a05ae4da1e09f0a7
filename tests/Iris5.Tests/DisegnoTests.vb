''' <summary>
''' T5: the drawing of FrmDefPonte, edited through the form's own handlers on a corner bridge.
''' </summary>
Public Class DisegnoTests
    Implements IDisposable

    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    Private Shared ReadOnly Property Prog As Iris5.ClsProgIris
        Get
            Return GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIris").GetField("prog").GetValue(Nothing)
        End Get
    End Property

    ''' <summary>The bridge of a test leaves the shared project after it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Prog.ponti.Clear()
    End Sub

    Private Shared Function Parete() As Iris5.ClsPareteIris
        Dim par As New Iris5.ClsPareteIris
        par.materiali.Add(New ClsMateriale With {.Descr = "Muratura", .Spess = 0.3, .Lambda = 0.5, .Mu = 10})
        par.CalcTot()
        Return par
    End Function

    ''' <summary>
    ''' A material put in the junction cell with "Inserisci materiale" and taken back by Annulla is
    ''' back after one Ripeti, which then has nothing left to redo.
    ''' </summary>
    <Fact>
    Public Sub RipetiRiportaLaModificaAnnullata()
        ZenvozoIO.ImpostaDB()
        Prog.ponti.Clear()
        Prog.ponti.Add(New Iris5.ClsPonteC(2) With {.ParInf = Parete(), .ParSup = Parete()})
        GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIris").GetField("IDpon").SetValue(Nothing, 1)
        Dim t As Type = GetType(Iris5.FrmDefPonte)
        Dim frm As New Iris5.FrmDefPonte
        frm.Carica()
        CType(t.GetField("grafica", Priv).GetValue(frm), Iris5.ClsGraf).SelMat.Add({0, 0})
        t.GetField("mtrl", Priv).SetValue(frm, New ClsMateriale With {.Descr = "Calcestruzzo", .Lambda = 2, .Mu = 100})
        t.GetMethod("MnuIns_Click", Priv).Invoke(frm, {frm, EventArgs.Empty})
        t.GetMethod("BtnUndo_Click", Priv).Invoke(frm, {frm, EventArgs.Empty})
        Assert.Equal(0, Prog.ponti(0).Mtrl(0, 0).Lambda)
        t.GetMethod("BtnRedo_Click", Priv).Invoke(frm, {frm, EventArgs.Empty})
        Assert.Equal(2, Prog.ponti(0).Mtrl(0, 0).Lambda)
        Assert.False(CType(t.GetProperty("BtnRedo", Priv).GetValue(frm), Windows.Forms.Button).Enabled)
        frm.Dispose()
    End Sub

End Class
