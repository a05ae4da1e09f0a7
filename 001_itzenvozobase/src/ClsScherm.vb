''' <summary>
''' Solar screen of a window, stored in finScherm keyed by window ID. TipoCalc 0 no screen, 1
''' Fshut given by the user, 2 Fshut computed by the window (EN 13363-1 simplified method, from
''' Tau, Rho, Alpha and Besterna: 0 internal, 1 external, 2 integrated). Fshut is the ratio
''' g_gl+sh / g_gl; FshutRif the same ratio for the reference building.
''' </summary>
Public Class ClsScherm
    ''' <summary>
    ''' Raised when Fshut is read with TipoCalc 0 or 2: the window's handler writes Fshut from its
    ''' glazing. It is not raised with TipoCalc 1, whose handler would read Fshut again.
    ''' </summary>
    Public Event GetFshut()
    Private mTipoCalc As Byte
    Private mBesterna As Byte
    Private mTau As Double, mRho As Double, mAlpha As Double
    ''' <summary>
    ''' Fshut and FshutRif start at 1, the ratio for glazing whose g is not reduced by a screen;
    ''' CreaTab gives the same default to both columns.
    ''' </summary>
    Private mFshut As Double = 1
    Private mFshutRif As Double = 1

    Public Property TipoCalc As Byte
        Get
            Return mTipoCalc
        End Get
        Set(value As Byte)
            mTipoCalc = value
        End Set
    End Property
    Public Property Besterna As Byte
        Get
            Return mBesterna
        End Get
        Set(value As Byte)
            mBesterna = value
        End Set
    End Property
    Public Property Tau As Double
        Get
            Return mTau
        End Get
        Set(value As Double)
            mTau = value
        End Set
    End Property
    Public Property Rho As Double
        Get
            Return mRho
        End Get
        Set(value As Double)
            mRho = value
        End Set
    End Property
    Public Property Alpha As Double
        Get
            Return mAlpha
        End Get
        Set(value As Double)
            mAlpha = value
        End Set
    End Property
    Public Property Fshut As Double
        Get
            ' Any value other than 1 raises the event, including values above 2. With no handler
            ' attached, the stored mFshut is returned.
            If mTipoCalc <> 1 Then RaiseEvent GetFshut()
            Return mFshut
        End Get
        Set(value As Double)
            mFshut = value
        End Set
    End Property
    Public Property FshutRif As Double
        Get
            Return mFshutRif
        End Get
        Set(value As Double)
            mFshutRif = value
        End Set
    End Property

    Public Function Clone() As ClsScherm
        ' The fields are copied directly, so no setter runs. The new object has no GetFshut
        ' handler, so reading its Fshut returns the copied value until a window handles the event.
        Return New ClsScherm With {.mTipoCalc = mTipoCalc, .mBesterna = mBesterna, .mTau = mTau, .mRho = mRho, .mAlpha = mAlpha, .mFshut = mFshut, .mFshutRif = mFshutRif}
    End Function

    ''' <summary>
    ''' Reads the reader's current row without calling Read. The field names must be present in the
    ''' row.
    ''' </summary>
    Public Sub Apri(ByVal DR As IDataReader)
        mTipoCalc = CByte(DR("tipoCalc"))
        mBesterna = CByte(DR("bEsterna"))
        mTau = CDbl(DR("tau")) : mRho = CDbl(DR("rho")) : mAlpha = CDbl(DR("alpha"))
        mFshut = CDbl(DR("fshut")) : mFshutRif = CDbl(DR("fshutRif"))
    End Sub
    Private Sub Apri(ByVal cmd As IDbCommand)
        Dim DR As IDataReader
        Try
            DR = cmd.ExecuteReader
        Catch
            ' Without the table (or with the older key IDfin) the screen keeps its values.
            Try
                ' Replace is case-sensitive, so "WHERE ID=@id" becomes "WHERE IDfin=@id" while the
                ' parameter name is untouched.
                cmd.CommandText = cmd.CommandText.Replace("ID", "IDfin") : DR = cmd.ExecuteReader
            Catch
                Exit Sub
            End Try
        End Try
        ' Only the first matching row is used. With no row, every field keeps its current value.
        If DR.Read Then Apri(DR)
        DR.Close()
    End Sub
    Public Sub Apri(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        Dim cmd As New OleDbCommand("SELECT * FROM finScherm WHERE ID=@id", cnn)
        cmd.Parameters.AddWithValue("@id", ID)
        Apri(cmd)
    End Sub
    Public Sub Apri(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLiteCommand("SELECT * FROM finScherm WHERE ID=@id", cnn)
        cmd.Parameters.AddWithValue("@id", ID)
        Apri(cmd)
    End Sub

    Private Sub Parametri(ByVal cmd As IDbCommand, ByVal ID As Integer)
        ' Fshut is read through its property, so when TipoCalc is not 1 the window's handler
        ' refreshes it before it is saved. The values follow the column order of sqlIns.
        AggiungiPar(cmd, ID, TipoCalc, Besterna, Tau, Rho, Alpha, Fshut, FshutRif)
    End Sub
    ''' <summary>
    ''' The placeholders are positional, so adding a column means changing both this list and the
    ''' value order in Parametri.
    ''' </summary>
    Private Const sqlIns As String = "INSERT INTO finScherm (ID, tipoCalc, bEsterna, tau, rho, alpha, fshut, fshutRif) VALUES (?, ?, ?, ?, ?, ?, ?, ?)"
    Public Sub Salva(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        Dim cmd As New OleDbCommand(sqlIns, cnn)
        Parametri(cmd, ID)
        cmd.ExecuteNonQuery()
    End Sub
    Public Sub Salva(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLiteCommand(sqlIns, cnn)
        Parametri(cmd, ID)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' A missing table is created and the insert is retried. Any other error is treated as
            ' the older IDfin key column, which is renamed before retrying. If the retry fails,
            ' its exception reaches the caller.
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Call New SQLiteCommand("ALTER TABLE finScherm RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
            End If
            cmd.ExecuteNonQuery()
        End Try
    End Sub
    Public Sub Elimina(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLiteCommand("DELETE FROM finScherm WHERE ID=@id", cnn)
        cmd.Parameters.AddWithValue("@id", ID)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' After the table is created the delete is not repeated, since the new table is empty.
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Try
                    Call New SQLiteCommand("ALTER TABLE finScherm RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
                    cmd.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
    End Sub
    Public Sub CreaTab(ByVal cnn As SQLiteConnection)
        ' There is no key or unique constraint. Salva inserts without deleting, so Elimina is
        ' expected to run first for the same ID, or duplicate rows accumulate and Apri reads only
        ' the first.
        Dim sql As String = "CREATE TABLE finScherm (
        ID INT DEFAULT 0,
        tipoCalc TINYINT DEFAULT 0,
        bEsterna TINYINT DEFAULT 0,
        tau DOUBLE DEFAULT 0,
        rho DOUBLE DEFAULT 0,
        alpha DOUBLE DEFAULT 0,
        fshut DOUBLE DEFAULT 1,
        fshutRif DOUBLE DEFAULT 1)"
        Call New SQLiteCommand(sql, cnn).ExecuteNonQuery()
    End Sub
End Class
