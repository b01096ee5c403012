''' <summary>
''' Drives a ToolStripProgressBar as a counter. The constructor sets its maximum and resets it to
''' zero, CountUp advances it without passing the maximum, and Clear, Max and Value read or set it
''' directly. MessageControlClass reaches these members only through the form's Invoke.
''' </summary>
Public Class ProgressBarMessage
    Implements CounterBehavior
    Private mProgressBar As System.Windows.Forms.ToolStripProgressBar
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Control As System.Windows.Forms.ToolStripProgressBar
        Get
            Control = mProgressBar
        End Get
        Set(value As System.Windows.Forms.ToolStripProgressBar)
            mProgressBar = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub]               コンストラクタ
    '-----------------------------------------------------------------------
    '       Parameters  [In]vProgressBar  対象プログレスバー
    '                   [In]vMax          最大値
    '-----------------------------------------------------------------------
    Public Sub New(ByRef vProgressBar As System.Windows.Forms.ToolStripProgressBar, vMax As Integer)
        mProgressBar = vProgressBar
        mProgressBar.Maximum = vMax
        mProgressBar.Value = 0
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] CountUp           加算
    '       Parameters  vMany       数字
    '-----------------------------------------------------------------------
    Public Sub CountUp(vMany As Integer) Implements CounterBehavior.CountUp
        With mProgressBar
            ' Adds only while Value + vMany stays at or below Maximum; otherwise the value is
            ' pinned to Maximum. Example: with Maximum 10 and Value 8, vMany 2 reaches 10 by
            ' addition, and vMany 3 reaches 10 through the else branch.
            If .Maximum > .Value + vMany - 1 Then
                .Value += vMany
            Else
                .Value = .Maximum
            End If
        End With
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Clear         クリア
    '-----------------------------------------------------------------------
    Public Sub Clear() Implements CounterBehavior.Clear
        mProgressBar.Value = 0
    End Sub
    '-----------------------------------------------------------------------
    '   [Property]  Max     MaxValue
    '-----------------------------------------------------------------------
    Public Property Max As Long Implements CounterBehavior.Max
        Get
            Max = mProgressBar.Maximum
        End Get
        Set(value As Long)
            ' The Long is narrowed to the bar's Integer Maximum, so values beyond the Integer
            ' range raise OverflowException.
            mProgressBar.Maximum = value
        End Set
    End Property

    Public Property Value As Long Implements CounterBehavior.Value
        Get
            Value = mProgressBar.Value
        End Get
        Set(value As Long)
            ' Also narrowed to Integer. The bar rejects values outside its minimum and maximum.
            mProgressBar.Value = value
        End Set
    End Property
End Class
