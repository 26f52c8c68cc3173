' Stand-in for the DTM framework's controls (JALDETO.GUI.Controls).
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.Conversion

Namespace JALDETO.GUI.Controls

    Public Class CJaldetoLabel
        Inherits Label
        Private m_Caption As String = ""
        Public Property TranslatorKey As String = ""

        ''' <summary>The text shown until the translator puts the dictionary's on.</summary>
        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(ByVal value As String)
                m_Caption = value
                Text = value
            End Set
        End Property
    End Class

    Public Class CJaldetoButton
        Inherits Button
        Public Property TranslatorKey As String = ""
        Public Property ParentBackColorWhite As Boolean
    End Class

    ''' <summary>The navigation bar of a step method: the step reached and the Back and Next buttons.</summary>
    Public Class CJaldetoProgressBar
        Inherits Panel
        Private ReadOnly m_Step As New Label With {.Location = New Point(8, 12), .AutoSize = True}
        Private m_Steps As Integer = 1
        Private m_Value As Integer
        Public ReadOnly Property NextButton As New CJaldetoButton With {.Text = "Next >", .Size = New Size(90, 24), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Public ReadOnly Property BackButton As New CJaldetoButton With {.Text = "< Back", .Size = New Size(90, 24), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}

        Public Sub New()
            Height = 40
            BackColor = CStyleGuideColors.COLOR_NAVIGATION
            NextButton.Location = New Point(Width - 98, 8)
            BackButton.Location = New Point(Width - 196, 8)
            Controls.AddRange(New Control() {m_Step, BackButton, NextButton})
            ShowStep()
        End Sub

        Public Property Steps() As Integer
            Get
                Return m_Steps
            End Get
            Set(ByVal value As Integer)
                m_Steps = value
                ShowStep()
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return m_Value
            End Get
            Set(ByVal value As Integer)
                m_Value = value
                ShowStep()
            End Set
        End Property

        Private Sub ShowStep()
            m_Step.Text = m_Value & " / " & m_Steps
        End Sub
    End Class

    ''' <summary>
    ''' Shows and edits one argument: caption, a field for the ControlType and the unit. The control
    ''' keeps its own Value; FuncArg shows an argument's value, and only the method copies it back.
    ''' An enumeration chooses from Edit, a list "value=text;value=text", limited to the values in
    ''' Range "1,3"; a float is limited by Range "low..high"; a string by StringLength.
    ''' </summary>
    Public Class CParameterControl
        Inherits UserControl

        Public Enum e_ParamType
            eString
            eEnumeration
            eFloat
        End Enum

        Private ReadOnly m_Caption As New Label With {.Dock = DockStyle.Left, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly m_Unit As New Label With {.Dock = DockStyle.Right, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly m_TextBox As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly m_ComboBox As New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
        Private ReadOnly m_ChoiceValues As New List(Of String)
        Private m_CaptionKey As String = ""
        Private m_ControlType As e_ParamType = e_ParamType.eString
        Private m_Edit As String = ""
        Private m_Range As String = ""
        Private m_Value As String = ""
        Private m_Locked As Boolean
        Private m_FuncArg As IFunctionArgument
        Private m_Splitter1Pos As Integer = 31
        Private m_Splitter2Pos As Integer = 14

        ''' <summary>
        ''' Raised once each time the value changes: by the user's entry, by Value or IntValue set from
        ''' code, or by a FuncArg that brings another value.
        ''' </summary>
        Public Event DataChangedByUser(ByVal Sender As CParameterControl)

        Public Property AppEnv As IAppEnvironment
        Public Property Conversion As Integer

        Public Sub New()
            Controls.AddRange(New Control() {m_TextBox, m_ComboBox, m_Unit, m_Caption})
            AddHandler m_ComboBox.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted
            AddHandler m_TextBox.Validated, AddressOf TextBox_Validated
            Size = New Size(400, 24)
        End Sub

        ''' <summary>The dictionary key of the caption; shown as it is until translated.</summary>
        Public Property Caption() As String
            Get
                Return m_CaptionKey
            End Get
            Set(ByVal value As String)
                m_CaptionKey = value
                m_Caption.Text = value
            End Set
        End Property

        Friend Property CaptionText() As String
            Get
                Return m_Caption.Text
            End Get
            Set(ByVal value As String)
                m_Caption.Text = value
            End Set
        End Property

        Public Property ControlType() As e_ParamType
            Get
                Return m_ControlType
            End Get
            Set(ByVal value As e_ParamType)
                m_ControlType = value
                m_ComboBox.Visible = value = e_ParamType.eEnumeration
                m_TextBox.Visible = Not m_ComboBox.Visible
                ShowValue()
            End Set
        End Property

        Public Property Edit() As String
            Get
                Return m_Edit
            End Get
            Set(ByVal value As String)
                m_Edit = If(value, "")
                ShowValue()
            End Set
        End Property

        Public Property Range() As String
            Get
                Return m_Range
            End Get
            Set(ByVal value As String)
                m_Range = If(value, "")
                ShowValue()
            End Set
        End Property

        Public Property StringLength() As Integer
            Get
                Return m_TextBox.MaxLength
            End Get
            Set(ByVal value As Integer)
                m_TextBox.MaxLength = value
            End Set
        End Property

        Public Property Unit() As String
            Get
                Return m_Unit.Text
            End Get
            Set(ByVal value As String)
                m_Unit.Text = value
            End Set
        End Property

        ''' <summary>Percent of the width for the caption.</summary>
        Public Property Splitter1Pos() As Integer
            Get
                Return m_Splitter1Pos
            End Get
            Set(ByVal value As Integer)
                m_Splitter1Pos = value
                OnResize(EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Percent of the width for the unit.</summary>
        Public Property Splitter2Pos() As Integer
            Get
                Return m_Splitter2Pos
            End Get
            Set(ByVal value As Integer)
                m_Splitter2Pos = value
                OnResize(EventArgs.Empty)
            End Set
        End Property

        Public Property Locked() As Boolean
            Get
                Return m_Locked
            End Get
            Set(ByVal value As Boolean)
                m_Locked = value
                m_TextBox.ReadOnly = value
                m_ComboBox.Enabled = Not value
            End Set
        End Property

        ''' <summary>The argument shown; setting it shows the argument's value.</summary>
        Public Property FuncArg() As IFunctionArgument
            Get
                Return m_FuncArg
            End Get
            Set(ByVal value As IFunctionArgument)
                m_FuncArg = value
                If value IsNot Nothing Then Me.Value = value.Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal value As String)
                value = If(value, "")
                Dim l_Changed As Boolean = value <> m_Value
                m_Value = value
                ShowValue()
                If l_Changed Then RaiseEvent DataChangedByUser(Me)
            End Set
        End Property

        Public Property IntValue() As Integer
            Get
                Dim l_Result As Integer
                Integer.TryParse(m_Value, l_Result)
                Return l_Result
            End Get
            Set(ByVal value As Integer)
                Me.Value = value.ToString()
            End Set
        End Property

        ''' <summary>The shown text of the value: for an enumeration the text of the current choice.</summary>
        Public ReadOnly Property Proc() As String
            Get
                If m_ControlType <> e_ParamType.eEnumeration Then Return m_Value
                Dim l_Text As String = Nothing
                Return If(Choices().TryGetValue(m_Value, l_Text), l_Text, m_Value)
            End Get
        End Property

        Private Function Choices() As Dictionary(Of String, String)
            Dim l_Result As New Dictionary(Of String, String)
            For Each l_Entry As String In m_Edit.Split(";"c)
                Dim l_Pos As Integer = l_Entry.IndexOf("="c)
                If l_Pos > 0 Then l_Result(l_Entry.Substring(0, l_Pos).Trim()) = l_Entry.Substring(l_Pos + 1).Trim()
            Next
            Return l_Result
        End Function

        ''' <summary>Whether a value lies within Range; every value does where Range is empty.</summary>
        Public Function InRange(ByVal a_Value As String) As Boolean
            If m_Range = "" Then Return True
            If m_ControlType = e_ParamType.eFloat Then
                Dim l_Bounds() As String = m_Range.Split(New String() {".."}, StringSplitOptions.None)
                Dim l_Number, l_Low, l_High As Double
                If Not CUnitConversion.ToNumber(a_Value, l_Number) Then Return False
                If l_Bounds.Length = 2 AndAlso CUnitConversion.ToNumber(l_Bounds(0), l_Low) AndAlso CUnitConversion.ToNumber(l_Bounds(1), l_High) Then Return l_Number >= l_Low AndAlso l_Number <= l_High
                Return True
            End If
            Return Array.IndexOf(m_Range.Split(","c), a_Value) >= 0
        End Function

        Private Sub ShowValue()
            If m_ControlType = e_ParamType.eEnumeration Then
                m_ComboBox.Items.Clear()
                m_ChoiceValues.Clear()
                For Each l_Choice As KeyValuePair(Of String, String) In Choices()
                    If l_Choice.Key = m_Value OrElse InRange(l_Choice.Key) Then
                        m_ChoiceValues.Add(l_Choice.Key)
                        m_ComboBox.Items.Add(l_Choice.Value)
                    End If
                Next
                m_ComboBox.SelectedIndex = m_ChoiceValues.IndexOf(m_Value)
            Else
                m_TextBox.Text = m_Value
            End If
        End Sub

        ''' <summary>Takes what the user entered; a value outside Range is refused and the old one shown.</summary>
        Private Sub TakeUserValue(ByVal a_Value As String)
            If a_Value = m_Value Then Exit Sub
            If m_ControlType = e_ParamType.eFloat Then
                Dim l_Number As Double
                If Not CUnitConversion.ToNumber(a_Value, l_Number) Then a_Value = Nothing
            End If
            If a_Value Is Nothing OrElse Not InRange(a_Value) Then
                ShowValue()
                Exit Sub
            End If
            Value = a_Value
        End Sub

        Private Sub ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs)
            If m_ComboBox.SelectedIndex >= 0 Then TakeUserValue(m_ChoiceValues(m_ComboBox.SelectedIndex))
        End Sub

        ''' <summary>Only the field that the control type shows takes the user's entry.</summary>
        Private Sub TextBox_Validated(ByVal sender As Object, ByVal e As EventArgs)
            If Not m_TextBox.ReadOnly AndAlso m_ControlType <> e_ParamType.eEnumeration Then TakeUserValue(m_TextBox.Text)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            m_Caption.Width = Width * m_Splitter1Pos \ 100
            m_Unit.Width = Width * m_Splitter2Pos \ 100
        End Sub
    End Class

End Namespace
