' Partial DevExpress form that keeps an OLE DB adapter, a dataset and a blink counter, and
' releases its component container when disposed.
Namespace CalleRa
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    Private _oleDbAdapter As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter()
    Private _caseDataSet As DataSet = New DataSet()
    Private _blinkCount As Integer = 0

    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on explicit disposal, not when called from the finalizer
        ' with disposing false.
        If disposing AndAlso _components IsNot Nothing Then _components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
