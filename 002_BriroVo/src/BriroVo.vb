' Exposes a database connection held in Cnn, opens the scheduling, Gantt and production forms, and
' passes work-hour lookups on to GetHours.
Imports System.Windows.Forms
Public Class BriroVo

    Public Property Connection() As Easy.Win.EasyDBConnection
        Get
            Return Cnn
        End Get
        Set(ByVal value As Easy.Win.EasyDBConnection)
            Cnn = value
        End Set
    End Property

    ''' <summary>
    ''' 自动排产
    ''' </summary>
    Public Function AutoMPS() As Boolean
        Dim frm As New frmAutoMPS
        ' AutoMPS stays at its default False unless the dialog closes with OK.
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            AutoMPS = True
        End If
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
        frm.Dispose()
        frm = Nothing
    End Function

    ''' <summary>
    ''' 显示甘特图
    ''' </summary>
    Public Sub ShowGantt()
        Dim frm As New frmGantt()
        ' Shown modelessly, so ShowGantt returns at once and the form is not disposed here.
        frm.Show()
    End Sub

    Public Function GetWorkHours(ByVal WorkProcedureID As Integer, ByVal WorkCenterID As Integer, ByVal MaterielID As Integer) As Double
        GetWorkHours = GetHours(WorkProcedureID, WorkCenterID, MaterielID)
    End Function

    Public Sub ProduceMgr()
        Dim frm As New frmProduceMgr
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
    End Sub
End Class
