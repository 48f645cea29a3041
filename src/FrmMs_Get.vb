Imports System.Data.OracleClient

''' <summary>マスタ検索画面: 起動時に共有の接続を受け取る。</summary>
Public Class FrmMs_Get
    Inherits Form
    ''' <summary>
    ''' The caller assigns the connection; this class never opens or closes it.
    ''' </summary>
    Public mcnnMate As OracleConnection
End Class

''' <summary>集計明細画面: 起動時に共有の接続を受け取る。</summary>
Public Class Frm集計明細
    Inherits Form
    Public gcnnMate As OracleConnection
End Class
