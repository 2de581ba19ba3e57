' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraEditors

    ''' <summary>A bar filled in proportion to Position out of Properties.Maximum.</summary>
    Public Class ProgressBarControl
        Inherits Control

        Private _position As Integer

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            Properties = New ProgressBarProperties(Me)
            Size = New Size(150, 18)
        End Sub

        Public ReadOnly Property Properties As ProgressBarProperties

        Public Property Position As Integer
            Get
                Return _position
            End Get
            Set(value As Integer)
                ' Position is clamped to 0..Maximum here, because this stub has no lower bound of
                ' its own. DevExpress clamps it to Properties.Minimum..Properties.Maximum.
                _position = Math.Max(0, Math.Min(value, Properties.Maximum))
                Invalidate()
                Update()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r = ClientRectangle
            e.Graphics.Clear(SystemColors.Window)
            If Properties.Maximum > 0 Then
                Dim w = CInt(CLng(r.Width) * _position \ Properties.Maximum)
                e.Graphics.FillRectangle(SystemBrushes.Highlight, 0, 0, w, r.Height)
            End If
            ControlPaint.DrawBorder(e.Graphics, r, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub
    End Class

    Public Class ProgressBarProperties
        Private ReadOnly _owner As ProgressBarControl
        Private _maximum As Integer = 100

        Friend Sub New(owner As ProgressBarControl)
            _owner = owner
        End Sub

        Public Property Maximum As Integer
            Get
                Return _maximum
            End Get
            Set(value As Integer)
                _maximum = Math.Max(0, value)
                If _owner.Position > _maximum Then _owner.Position = _maximum
                _owner.Invalidate()
            End Set
        End Property
    End Class

End Namespace
