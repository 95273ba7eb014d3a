'-------------------------------------------------------------------------------
'   スタブ    :System.Data.OracleClient 代替
'   機能説明  :Oracle サーバーの代わりにローカルの PostgreSQL へ Npgsql で接続する。
'              本プログラムが呼ぶクラス・メンバーだけを持つ (データベースのスタンドイン)。
'              SQL はそのまま渡し、:名前 のパラメータは Npgsql がそのまま解釈する。
'-------------------------------------------------------------------------------
Imports Npgsql

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Implements IDisposable

        Friend mcnn As NpgsqlConnection

        Public Sub New()
            mcnn = New NpgsqlConnection()
        End Sub

        Public Sub New(ByVal strConnect As String)
            mcnn = New NpgsqlConnection(strConnect)
        End Sub

        Public Property ConnectionString As String
            Get
                Return mcnn.ConnectionString
            End Get
            Set(ByVal value As String)
                mcnn.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            mcnn.Open()
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mcnn.Dispose()
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Friend mcmd As NpgsqlCommand
        Private mParameters As OracleParameterCollection

        ''' <summary>
        ''' Only this constructor is provided; the System.Data.OracleClient class also has a
        ''' parameterless one.
        ''' </summary>
        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            mcmd = New NpgsqlCommand(strSQL, cnn.mcnn)
            mParameters = New OracleParameterCollection(mcmd.Parameters)
        End Sub

        Public Property CommandText As String
            Get
                Return mcmd.CommandText
            End Get
            Set(ByVal value As String)
                mcmd.CommandText = value
            End Set
        End Property

        Public ReadOnly Property Parameters As OracleParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return mcmd.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return mcmd.ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mcmd.Dispose()
        End Sub
    End Class

    Public Class OracleParameterCollection

        Private mParameters As NpgsqlParameterCollection

        Friend Sub New(ByVal prms As NpgsqlParameterCollection)
            mParameters = prms
        End Sub

        ''' <summary>
        ''' The System.Data.OracleClient method returns the new OracleParameter; this stub returns
        ''' nothing and strips a leading colon from the name before passing it to Npgsql.
        ''' </summary>
        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            mParameters.AddWithValue(strName.TrimStart(":"c), objValue)
        End Sub
    End Class

    Public Class OracleDataAdapter
        Implements IDisposable

        Private mdad As NpgsqlDataAdapter

        Public Sub New(ByVal cmd As OracleCommand)
            mdad = New NpgsqlDataAdapter(cmd.mcmd)
        End Sub

        Public Function Fill(ByVal dtb As DataTable) As Integer
            Return mdad.Fill(dtb)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mdad.Dispose()
        End Sub
    End Class

End Namespace
