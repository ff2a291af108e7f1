<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PopupColorPickerEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Picker = New GarnoTo.PopupColorPicker()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.edBlue = New InputLabel()
        Me.edGreen = New InputLabel()
        Me.edRed = New InputLabel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Picker
        '
        Me.Picker.BackColor = System.Drawing.Color.Black
        Me.Picker.Dock = System.Windows.Forms.DockStyle.Left
        Me.Picker.Location = New System.Drawing.Point(0, 0)
        Me.Picker.Name = "Picker"
        Me.Picker.SelectedColor = System.Drawing.Color.Black
        Me.Picker.Size = New System.Drawing.Size(46, 23)
        Me.Picker.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 32.74648!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.4507!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.edBlue, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.edGreen, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.edRed, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(46, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(105, 23)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'edBlue
        '
        Me.edBlue.AllowChangeValueMouseUpDown = True
        Me.edBlue.AllowInputAfterDoubleClick = True
        Me.edBlue.Caption = "Text"
        Me.edBlue.CaptionAlignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.edBlue.CaptionForeColor = System.Drawing.SystemColors.ControlText
        Me.edBlue.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.edBlue.DecimalPlaces = 0
        Me.edBlue.Default_Unit_Imperial = """"
        Me.edBlue.Default_Unit_Metric = "cm"
        Me.edBlue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.edBlue.HideCaption = True
        Me.edBlue.Increment = 1.0!
        Me.edBlue.IncrementLarge = 10.0!
        Me.edBlue.Indeterminate = False
        Me.edBlue.InternalSize = Globals.InternalSize.Small
        Me.edBlue.Location = New System.Drawing.Point(72, 3)
        Me.edBlue.MaxValue = 255.0!
        Me.edBlue.MinValue = 0.0!
        Me.edBlue.Name = "edBlue"
        Me.edBlue.ShowValueOnDisable = True
        Me.edBlue.Size = New System.Drawing.Size(30, 17)
        Me.edBlue.TabIndex = 4
        Me.edBlue.UnderlineValue = True
        Me.edBlue.UnitText = ""
        Me.edBlue.UseMeasurement = False
        Me.edBlue.UserDrawText = False
        Me.edBlue.UserText = ""
        Me.edBlue.Value = 255.0R
        Me.edBlue.ValueAlignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.edBlue.ValueBackgroundColor = System.Drawing.Color.Transparent
        Me.edBlue.ValueFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.edBlue.ValueForeColor = System.Drawing.SystemColors.Highlight
        '
        'edGreen
        '
        Me.edGreen.AllowChangeValueMouseUpDown = True
        Me.edGreen.AllowInputAfterDoubleClick = True
        Me.edGreen.Caption = "Text"
        Me.edGreen.CaptionAlignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.edGreen.CaptionForeColor = System.Drawing.SystemColors.ControlText
        Me.edGreen.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.edGreen.DecimalPlaces = 0
        Me.edGreen.Default_Unit_Imperial = """"
        Me.edGreen.Default_Unit_Metric = "cm"
        Me.edGreen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.edGreen.HideCaption = True
        Me.edGreen.Increment = 1.0!
        Me.edGreen.IncrementLarge = 10.0!
        Me.edGreen.Indeterminate = False
        Me.edGreen.InternalSize = Globals.InternalSize.Small
        Me.edGreen.Location = New System.Drawing.Point(37, 3)
        Me.edGreen.MaxValue = 255.0!
        Me.edGreen.MinValue = 0.0!
        Me.edGreen.Name = "edGreen"
        Me.edGreen.ShowValueOnDisable = True
        Me.edGreen.Size = New System.Drawing.Size(29, 17)
        Me.edGreen.TabIndex = 3
        Me.edGreen.UnderlineValue = True
        Me.edGreen.UnitText = ""
        Me.edGreen.UseMeasurement = False
        Me.edGreen.UserDrawText = False
        Me.edGreen.UserText = ""
        Me.edGreen.Value = 255.0R
        Me.edGreen.ValueAlignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.edGreen.ValueBackgroundColor = System.Drawing.Color.Transparent
        Me.edGreen.ValueFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.edGreen.ValueForeColor = System.Drawing.SystemColors.Highlight
        '
        'edRed
        '
        Me.edRed.AllowChangeValueMouseUpDown = True
        Me.edRed.AllowInputAfterDoubleClick = True
        Me.edRed.Caption = "Text"
        Me.edRed.CaptionAlignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.edRed.CaptionForeColor = System.Drawing.SystemColors.ControlText
        Me.edRed.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.edRed.DecimalPlaces = 0
        Me.edRed.Default_Unit_Imperial = """"
        Me.edRed.Default_Unit_Metric = "cm"
        Me.edRed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.edRed.HideCaption = True
        Me.edRed.Increment = 1.0!
        Me.edRed.IncrementLarge = 10.0!
        Me.edRed.Indeterminate = False
        Me.edRed.InternalSize = Globals.InternalSize.Small
        Me.edRed.Location = New System.Drawing.Point(3, 3)
        Me.edRed.MaxValue = 255.0!
        Me.edRed.MinValue = 0.0!
        Me.edRed.Name = "edRed"
        Me.edRed.ShowValueOnDisable = True
        Me.edRed.Size = New System.Drawing.Size(28, 17)
        Me.edRed.TabIndex = 2
        Me.edRed.UnderlineValue = True
        Me.edRed.UnitText = ""
        Me.edRed.UseMeasurement = False
        Me.edRed.UserDrawText = False
        Me.edRed.UserText = ""
        Me.edRed.Value = 255.0R
        Me.edRed.ValueAlignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.edRed.ValueBackgroundColor = System.Drawing.Color.Transparent
        Me.edRed.ValueFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.edRed.ValueForeColor = System.Drawing.SystemColors.Highlight
        '
        'PopupColorPickerEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Picker)
        Me.Name = "PopupColorPickerEditor"
        Me.Size = New System.Drawing.Size(222, 23)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Picker As GarnoTo.PopupColorPicker
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents edBlue As InputLabel
    Friend WithEvents edGreen As InputLabel
    Friend WithEvents edRed As InputLabel

End Class
