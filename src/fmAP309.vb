' Designer-generated half of a Windows Forms form. It holds the component container and the
' control fields. Its Dispose override releases the container before handing off to the base Form.
' The controls are report and print buttons, C1 FlexGrid grids, C1 docking tab pages, range text
' boxes and filter check boxes. WithEvents lets event handlers declared with Handles attach to
' these controls.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base disposal run even if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing is True) and
            ' only when it was created, so a finalizer-path call never touches managed objects.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base Form disposal runs last, after the form's own container is released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Like every WithEvents field below, this is Nothing until assigned, and its Handles-bound
    ''' handlers attach only when an instance is assigned.
    ''' </summary>
    Friend WithEvents cmdPrintByItemName3 As System.Windows.Forms.Button
    Friend WithEvents cmdItemDaySum As System.Windows.Forms.Button
    Friend WithEvents cmdPrintItemMonth As System.Windows.Forms.Button
    ''' <summary>
    ''' The grids use the C1 FlexGrid Classic API rather than the standard DataGridView.
    ''' </summary>
    Friend WithEvents fgMenuItem As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents pag6 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkSelectServIDOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelectItem As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOrderUserR1 As System.Windows.Forms.Button
    Friend WithEvents C1FlexGridClassic1 As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents pag7 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdItemTimeRpt As System.Windows.Forms.Button
    Friend WithEvents fgTemp6 As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents C1FlexGridClassic2 As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents fg6 As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents pag8 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdTM88PrintKPType As System.Windows.Forms.Button
    Friend WithEvents cmdPrintKPType As System.Windows.Forms.Button
    Friend WithEvents fgKPtype As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents fg2 As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents pnl01 As System.Windows.Forms.Panel
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents txtDateE As System.Windows.Forms.TextBox
    Friend WithEvents txtDateB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPrinter As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectItem As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteFgMenuItem As System.Windows.Forms.Button
    Friend WithEvents cmdClearFgMenuItem As System.Windows.Forms.Button
    ''' <summary>
    ''' Despite its label-style name, lbl91 is a docking tab page like pag6 through pag8.
    ''' </summary>
    Friend WithEvents lbl91 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents lbl92 As System.Windows.Forms.Label
    ''' <summary>
    ''' The range bounds are plain TextBoxes, so their values arrive as strings.
    ''' </summary>
    Friend WithEvents txtCodeE As System.Windows.Forms.TextBox
    Friend WithEvents txtCodeB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtItemCodeTblType As System.Windows.Forms.TextBox
    Friend WithEvents lbl93 As System.Windows.Forms.Label
    Friend WithEvents cmdItemCodeRpt As System.Windows.Forms.Button
    Friend WithEvents chkItemCodeTblType As System.Windows.Forms.CheckBox
    Friend WithEvents cmdItemDiscountCheck As System.Windows.Forms.Button
    Friend WithEvents cmdItemMenuTypeCheck As System.Windows.Forms.Button
    Friend WithEvents cmdPrint_TM88 As System.Windows.Forms.Button
    Friend WithEvents chkNoCancelItem As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSaleOutRpt As System.Windows.Forms.Button
    Friend WithEvents cmdGroupByRemark As System.Windows.Forms.Button
    ''' <summary>
    ''' A plain private field rather than a control, so the designer never sets it and it stays
    ''' Nothing until other form code assigns it.
    ''' </summary>
    Private msVER_ID As String
End Class
