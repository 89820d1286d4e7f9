' Declares the child controls of a Windows Forms user control as WithEvents fields, so that
' handlers tied to them by Handles clauses follow whatever object each field holds. The
' constructor only runs InitializeComponent. Dispose releases the shared components container
' first, then always hands off to the base control in a Finally block.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Paleta1
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because each field is WithEvents, assigning a new control to it detaches Handles-based
    ''' handlers from the old instance and attaches them to the new one; while the field is Nothing,
    ''' those handlers receive no events.
    ''' </summary>
    Friend WithEvents Button29 As Button
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents Button25 As Button
    Friend WithEvents Button27 As Button
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label7 As Label
    ''' <summary>
    ''' Each context menu item has its own WithEvents field, so its handlers bind per item once that
    ''' field is set.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents DodajEtazuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents IzmjeniPodatkeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ZumirajNaEtazuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PomakniGoreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PomakniDoljeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ObrisiEtazuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button33 As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents NumericUpDown3 As NumericUpDown
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RadioButton8 As RadioButton
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents RadioButton9 As RadioButton
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Button34 As Button
    Friend WithEvents Button35 As Button
    Friend WithEvents Button36 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Button38 As Button
    Friend WithEvents Button37 As Button
    Friend WithEvents RadioButton11 As RadioButton
    Friend WithEvents RadioButton10 As RadioButton
    Friend WithEvents Button43 As Button
    Friend WithEvents Button42 As Button
    Friend WithEvents Button41 As Button
    Friend WithEvents Button40 As Button
    Friend WithEvents Button39 As Button
    Friend WithEvents Button45 As Button
    Friend WithEvents Button44 As Button
    Friend WithEvents RadioButton14 As RadioButton
    Friend WithEvents RadioButton13 As RadioButton
    Friend WithEvents RadioButton12 As RadioButton
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents ListView2 As ListView
    Friend WithEvents Button46 As Button
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Button47 As Button
    Friend WithEvents ImageList2 As ImageList
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents Button50 As Button
    Friend WithEvents Button49 As Button
    Friend WithEvents Button48 As Button
    Friend WithEvents Button52 As Button
    Friend WithEvents Button51 As Button
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label13 As Label
    Friend WithEvents NumericUpDown5 As NumericUpDown
    Friend WithEvents Label12 As Label
    Friend WithEvents Button53 As Button
    Friend WithEvents NumericUpDown4 As NumericUpDown

    ''' <summary>
    ''' The designer and toolbox need this public parameterless constructor to create the control;
    ''' it does no work besides InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when called during finalization, where managed objects must not
            ' be touched. components is Nothing when no component was ever added, and this check
            ' skips the call in that case.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base control still releases its own resources even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
