''' <summary>
''' One pane of a glazing: thickness [m] and hemispherical emissivity of its outdoor-side (epsEst)
''' and room-side (epsInt) faces; 0.837 is uncoated soda-lime glass (EN 673).
''' </summary>
Public Class ClsVetro
    Public Spess As Double = 0.004
    Public epsInt As Double = 0.837
    Public epsEst As Double = 0.837
    Public Function Clone() As ClsVetro
        Return New ClsVetro With {.Spess = Spess, .epsInt = epsInt, .epsEst = epsEst}
    End Function
End Class

''' <summary>
''' Glazing (transparent part) of a window: panes Me(1) (outdoor side) to Me(NrVetri), the gas gap
''' Interc(j) between pane j and pane j+1, Ug and g. Stored in finTrasp, one row per pane (ID, nr),
''' and the gaps in finInterc (ID, nr).
''' </summary>
Public Class ClsTrasp
    Public Event NrVetriChanged()
    Public Event GetArea()
    Public Event SetUcalc()
    Private mVetri As New List(Of ClsVetro) From {New ClsVetro}
    Private mInterc As New List(Of ClsIntercGas)
    Private mArea As Double
    Private mU As Double
    Private mGgln As Double
    Public Property IndSpess As Byte
    Public Property IndEps As Byte
    Public Property IndGas As Byte

    Public Property NrVetri As Integer
        Get
            Return mVetri.Count
        End Get
        Set(value As Integer)
            If value = mVetri.Count Then Exit Property
            While mVetri.Count < value
                mVetri.Add(New ClsVetro) : mInterc.Add(NuovaInterc)
            End While
            While mVetri.Count > value
                mVetri.RemoveAt(mVetri.Count - 1) : mInterc.RemoveAt(mInterc.Count - 1)
            End While
            RaiseEvent NrVetriChanged()
            RaiseEvent SetUcalc()
        End Set
    End Property
    ''' <summary>Pane i, from 1 (outdoor side) to NrVetri.</summary>
    Default Public ReadOnly Property Item(ByVal i As Integer) As ClsVetro
        Get
            Return mVetri(i - 1)
        End Get
    End Property
    ''' <summary>Gas gap j, between pane j and pane j+1 (1 to NrVetri-1).</summary>
    Public ReadOnly Property Interc(ByVal j As Integer) As ClsIntercGas
        Get
            Return mInterc(j - 1)
        End Get
    End Property
    ''' <summary>Emissivity of the outdoor face of the glazing.</summary>
    Public Property EpsEst As Double
        Get
            Return mVetri(0).epsEst
        End Get
        Set(value As Double)
            mVetri(0).epsEst = value
        End Set
    End Property
    Public Property Area As Double
        Get
            RaiseEvent GetArea()
            Return mArea
        End Get
        Set(value As Double)
            mArea = value
        End Set
    End Property
    ''' <summary>
    ''' Ug [W/m²K]. A positive value set by the user wins; otherwise it is computed by EN 673 from
    ''' the panes and the gaps (whose R it writes).
    ''' </summary>
    Public Property U As Double
        Get
            If mU > 0 Then Return mU
            Return CalcU()
        End Get
        Set(value As Double)
            If mU = value Then Exit Property
            mU = value
            RaiseEvent SetUcalc()
        End Set
    End Property
    ''' <summary>Total solar energy transmittance at normal incidence.</summary>
    Public Property Ggln As Double
        Get
            Return mGgln
        End Get
        Set(value As Double)
            mGgln = value
        End Set
    End Property
    ''' <summary>Mean total solar energy transmittance, g_gl = F_w g_gl,n with F_w 0.9 (UNI/TS 11300-1).</summary>
    Public ReadOnly Property Ggl As Double
        Get
            Return 0.9 * mGgln
        End Get
    End Property

    ''' <summary>A new gap: 12 mm of air.</summary>
    Private Function NuovaInterc() As ClsIntercGas
        Return New ClsIntercGas With {.IDgas = 1, .Spess = 0.012}
    End Function
    Private Function CalcU() As Double
        ' EN 673: he = 23, hi = 3.6 + 4.1 eps/0.837, glass 1 W/mK; each gap hs = hr + hg with
        ' Tm 283 K, ΔT 15 K (vertical glazing: Nu = 0.035 (Gr Pr)^0.38, at least 1).
        Dim Tm As Double = 283, dT As Double = 15
        Dim R As Double = 1 / 23 + 1 / (3.6 + 4.1 * mVetri(NrVetri - 1).epsInt / 0.837)
        For i As Integer = 1 To NrVetri
            R += Me(i).Spess / 1.0
            If i < NrVetri Then
                With Interc(i)
                    Dim hr As Double = 4 * 0.0000000567 * Tm ^ 3 / (1 / Me(i).epsInt + 1 / Me(i + 1).epsEst - 1)
                    Dim Gr As Double = 9.81 * .Spess ^ 3 * dT * .Rho ^ 2 / (Tm * .Mu ^ 2)
                    Dim Nu As Double = Math.Max(1, 0.035 * (Gr * .Mu * .C / .Lambda) ^ 0.38)
                    .R = 1 / (hr + Nu * .Lambda / .Spess)
                    R += .R
                End With
            End If
        Next
        Return 1 / R
    End Function

    Public Function Clone() As ClsTrasp
        Dim t As New ClsTrasp With {.mArea = mArea, .mU = mU, .mGgln = mGgln, .IndSpess = IndSpess, .IndEps = IndEps, .IndGas = IndGas}
        t.mVetri = mVetri.Select(Function(v) v.Clone).ToList
        t.mInterc = mInterc.Select(Function(g) g.Clone).ToList
        Return t
    End Function

    Private Sub Apri(ByVal cmd As IDbCommand)
        Dim DR As IDataReader
        Try
            DR = cmd.ExecuteReader
        Catch
            ' Without the table (or with the older key IDfin) the glazing keeps its values.
            Try
                cmd.CommandText = cmd.CommandText.Replace("ID", "IDfin") : DR = cmd.ExecuteReader
            Catch
                Exit Sub
            End Try
        End Try
        Dim vetri As New List(Of ClsVetro)
        While DR.Read
            vetri.Add(New ClsVetro With {.Spess = CDbl(DR("spess")), .epsInt = CDbl(DR("epsInt")), .epsEst = CDbl(DR("epsEst"))})
            mU = CDbl(DR("U")) : mGgln = CDbl(DR("g"))
        End While
        DR.Close()
        If vetri.Count = 0 Then Exit Sub
        mVetri = vetri
        mInterc = New List(Of ClsIntercGas)
        For j As Integer = 1 To vetri.Count - 1
            mInterc.Add(NuovaInterc)
        Next
        ' The pane count may have changed: the window reloads its factors and its U.
        RaiseEvent NrVetriChanged()
        RaiseEvent SetUcalc()
    End Sub
    Public Sub Apri(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        Dim cmd As New OleDbCommand("SELECT * FROM finTrasp WHERE ID=@id ORDER BY nr", cnn)
        cmd.Parameters.AddWithValue("@id", ID)
        Apri(cmd)
        For j As Integer = 1 To NrVetri - 1
            Interc(j).Apri(cnn, ID, j)
        Next
    End Sub
    Public Sub Apri(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLiteCommand("SELECT * FROM finTrasp WHERE ID=@id ORDER BY nr", cnn)
        cmd.Parameters.AddWithValue("@id", ID)
        Apri(cmd)
        For j As Integer = 1 To NrVetri - 1
            Interc(j).Apri(cnn, ID, j)
        Next
    End Sub

    Private Const sqlIns As String = "INSERT INTO finTrasp (ID, nr, U, g, spess, epsInt, epsEst) VALUES (?, ?, ?, ?, ?, ?, ?)"
    Private Sub Parametri(ByVal cmd As IDbCommand, ByVal ID As Integer, ByVal nr As Integer)
        cmd.Parameters.Clear()
        AggiungiPar(cmd, ID, nr, mU, mGgln, Me(nr).Spess, Me(nr).epsInt, Me(nr).epsEst)
    End Sub
    Public Sub Salva(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        Dim cmd As New OleDbCommand(sqlIns, cnn)
        For i As Integer = 1 To NrVetri
            Parametri(cmd, ID, i) : cmd.ExecuteNonQuery()
            If i < NrVetri Then Interc(i).Salva(cnn, ID, i)
        Next
    End Sub
    Public Sub Salva(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLiteCommand(sqlIns, cnn)
        For i As Integer = 1 To NrVetri
            Parametri(cmd, ID, i)
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                If ex.Message Like "*no such table*" Then
                    CreaTab(cnn)
                Else
                    Call New SQLiteCommand("ALTER TABLE finTrasp RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
                End If
                cmd.ExecuteNonQuery()
            End Try
            If i < NrVetri Then Interc(i).Salva(cnn, ID, i)
        Next
    End Sub
    Public Sub Elimina(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLiteCommand("DELETE FROM finTrasp WHERE ID=@id", cnn)
        cmd.Parameters.AddWithValue("@id", ID)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Try
                    Call New SQLiteCommand("ALTER TABLE finTrasp RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
                    cmd.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
        Call New ClsIntercGas().Elimina(cnn, ID)
    End Sub
    Public Sub CreaTab(ByVal cnn As SQLiteConnection)
        Dim sql As String = "CREATE TABLE finTrasp (
        ID INT DEFAULT 0,
        nr TINYINT DEFAULT 0,
        U DOUBLE DEFAULT 0,
        g DOUBLE DEFAULT 0,
        spess DOUBLE DEFAULT 0,
        epsInt DOUBLE DEFAULT 0,
        epsEst DOUBLE DEFAULT 0)"
        Call New SQLiteCommand(sql, cnn).ExecuteNonQuery()
    End Sub
End Class
