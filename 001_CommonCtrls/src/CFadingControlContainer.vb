''' <summary>
''' Stacks elements from top to bottom in array order. The inner panel height is the sum of the
''' visible element heights, and AutoScroll on this control scrolls any overflow.
''' </summary>
Public Class CFadingControlContainer
#Region "New/Initialize/Finalize"
    ' Moet for precompiling
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyInitialize()

    End Sub

    Sub New(ByVal a_FadingElements() As CFadingControlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyInitialize(a_FadingElements)

    End Sub

    Sub New(ByVal a_Controls() As System.Windows.Forms.UserControl)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyInitialize(a_Controls)

    End Sub

    ''' <summary>
    ''' With no elements yet, this sets the panel height to 0.
    ''' </summary>
    Private Sub MyInitialize()
        UpdateControl()
    End Sub

    Private Sub MyInitialize(ByVal a_FadingElements() As CFadingControlElement)
        AddRange(a_FadingElements)
    End Sub

    Private Sub MyInitialize(ByVal a_Ctrls() As System.Windows.Forms.UserControl)
        AddRange(a_Ctrls)
    End Sub

    Private Sub UpdateControl()

        ' All previously added controls are removed from the control. 
        pnl_ControlContainer.Controls.Clear()

        ' Next all controls are added to the pnl_ControlContainer.
        ' It is important to recognize that controls should be added in descending 
        ' order, to provide the desired layout order. 
        If m_FadingControls.Length > 0 Then
            ' Top-docked controls with a higher index in Controls are placed first, so adding them
            ' in reverse leaves element 0 at the top.
            For l_Cnt As Integer = m_FadingControls.Length - 1 To 0 Step -1
                pnl_ControlContainer.Controls.Add(m_FadingControls(l_Cnt))
                m_FadingControls(l_Cnt).Dock = DockStyle.Top
            Next
        End If

        ' The pnl_ControlContainer height gets the containers height. 
        pnl_ControlContainer.Height = GetHeight(m_FadingControls)

    End Sub

    ' Returns the height of the FadingControls.
    Private Function GetHeight(ByVal a_FadingControls() As CFadingControlElement) As Integer
        ' Hidden elements add nothing, and an empty list gives height 0.
        Dim l_Height As Integer = 0
        For l_Cnt As Integer = 0 To a_FadingControls.Length - 1
            If a_FadingControls(l_Cnt).Visible Then l_Height += a_FadingControls(l_Cnt).Height
        Next

        Return l_Height
    End Function

#End Region

#Region "FadingElement Hanlding Methods"
    Private Sub AddElement(ByVal a_FadingElement As CFadingControlElement)
        ' One element added.
        ReDim Preserve m_FadingControls(m_FadingControls.Length)
        ' Store in member.
        m_FadingControls(m_FadingControls.Length - 1) = a_FadingElement
        ' Every element gets both handlers here. RemoveElement and ClearElements detach them, so
        ' elements should leave the list only through those.
        AddHandler m_FadingControls(m_FadingControls.Length - 1).ExpandedChanged, AddressOf CFadingControlElement_ExpandedChanged
        AddHandler m_FadingControls(m_FadingControls.Length - 1).VisibleChanged, AddressOf CFadingControlContainer_VisibleChanged

    End Sub

    ''' <summary>
    ''' a_Idx must be 0 to Length - 1. ReDim Preserve to Length - 2 leaves an empty array when one
    ''' element was left.
    ''' </summary>
    Private Sub RemoveElement(ByVal a_Idx As Integer)

        ' First the last handlers are removed. 
        RemoveHandler m_FadingControls(a_Idx).ExpandedChanged, AddressOf CFadingControlElement_ExpandedChanged
        RemoveHandler m_FadingControls(a_Idx).VisibleChanged, AddressOf CFadingControlContainer_VisibleChanged

        ' Then all items to the left are moved 1 to the left, overwriting alos the to be removed element. 
        For l_Cnt As Integer = a_Idx + 1 To m_FadingControls.Length - 1
            m_FadingControls(l_Cnt - 1) = m_FadingControls(l_Cnt)
        Next

        ' The array is shrinked with 1 element. 
        ReDim Preserve m_FadingControls(m_FadingControls.Length - 2)

    End Sub

    ''' <summary>
    ''' a_Idx may be 0 to Length, where Length appends. Example: A, B, C with X inserted at 1 gives
    ''' A, X, B, C.
    ''' </summary>
    Private Sub InsertElementAt(ByVal a_Idx As Integer, ByVal a_FadingElement As CFadingControlElement)
        ' One element added.
        ReDim Preserve m_FadingControls(m_FadingControls.Length)
        ' To make place for one extra. We start from the last.

        For l_Cnt As Integer = m_FadingControls.Length - 1 To a_Idx + 1 Step -1
            m_FadingControls(l_Cnt) = m_FadingControls(l_Cnt - 1)
        Next
        ' Store in member.
        m_FadingControls(a_Idx) = a_FadingElement

        AddHandler m_FadingControls(a_Idx).ExpandedChanged, AddressOf CFadingControlElement_ExpandedChanged
        AddHandler m_FadingControls(a_Idx).VisibleChanged, AddressOf CFadingControlContainer_VisibleChanged

    End Sub


    Private Sub ClearElements()
        ' All handlers are no longer necessary. 
        For l_Cnt As Integer = 0 To m_FadingControls.Length - 1
            RemoveHandler m_FadingControls(l_Cnt).ExpandedChanged, AddressOf CFadingControlElement_ExpandedChanged
            RemoveHandler m_FadingControls(l_Cnt).VisibleChanged, AddressOf CFadingControlContainer_VisibleChanged
        Next
        ' Redim of array.
        ReDim m_FadingControls(-1)

    End Sub

#End Region


#Region "Methods"


    ''' <summary>
    ''' Every Add and InsertAt rebuilds the whole panel through UpdateControl.
    ''' </summary>
    Public Function Add() As CFadingControlElement
        ' Creates a new onject. 
        Dim l_FadingElement As New CFadingControlElement

        ' Adds the object. 
        AddElement(l_FadingElement)

        ' Shows all controls.
        UpdateControl()

        Add = l_FadingElement
    End Function

    Public Function Add(ByVal a_UserCtrl As System.Windows.Forms.UserControl) As CFadingControlElement
        ' Creates a new onject. 
        Dim l_FadingElement As New CFadingControlElement(a_UserCtrl)

        ' Adds the object. 
        AddElement(l_FadingElement)

        ' Shows all controls.
        UpdateControl()

        Add = l_FadingElement

    End Function

    Public Sub Add(ByVal a_FadingElement As CFadingControlElement)
        ' Adds an existing object. 
        AddElement(a_FadingElement)

        ' Shows all controls.
        UpdateControl()
    End Sub

    ''' <summary>
    ''' UpdateControl runs once after the whole range, not once per element.
    ''' </summary>
    Public Sub AddRange(ByVal a_UserCtrls() As System.Windows.Forms.UserControl)
        For Each l_UserCtrl As System.Windows.Forms.UserControl In a_UserCtrls
            AddElement(New CFadingControlElement(l_UserCtrl))
        Next

        ' Shows all controls.
        UpdateControl()

    End Sub

    Public Sub AddRange(ByVal a_FadingElements() As CFadingControlElement)
        For Each l_FadingControl As CFadingControlElement In a_FadingElements
            AddElement(l_FadingControl)
        Next

        ' Shows all controls.
        UpdateControl()
    End Sub

    Public Sub Remove(ByVal a_Index As Integer)
        RemoveElement(a_Index)

        ' Shows all controls.
        UpdateControl()

    End Sub


    Public Function InsertAt(ByVal a_Index As Integer, ByVal a_UserCtrl As System.Windows.Forms.UserControl) As CFadingControlElement
        ' Creates a new onject. 
        Dim l_FadingElement As New CFadingControlElement(a_UserCtrl)

        ' Adds the object. 
        InsertElementAt(a_Index, l_FadingElement)

        ' Shows all controls.
        UpdateControl()

        InsertAt = l_FadingElement

    End Function

    Public Function InsertAt(ByVal a_Index As Integer) As CFadingControlElement
        ' Creates a new onject. 
        Dim l_FadingElement As New CFadingControlElement

        ' Adds the object. 
        InsertElementAt(a_Index, l_FadingElement)

        ' Shows all controls.
        UpdateControl()

        InsertAt = l_FadingElement

    End Function

    Public Sub InsertAt(ByVal a_Index As Integer, ByVal a_FadingElement As CFadingControlElement)
        ' Adds an existing object. 
        InsertElementAt(a_Index, a_FadingElement)

        ' Shows all controls.
        UpdateControl()
    End Sub


    Public Sub Clear()

        ' All element are removed. 
        ClearElements()

        ' Also the UI is updated. 
        UpdateControl()

    End Sub

    ' Member that keeps track of the elements
    Private m_FadingControls() As CFadingControlElement = New CFadingControlElement(-1) {}

#End Region

#Region "Events"

    ''' <summary>
    ''' The height is recalculated before the event is raised, so listeners see the new layout.
    ''' </summary>
    Private Sub CFadingControlElement_ExpandedChanged(ByVal sender As Object, ByVal e As CFadingControlElement.CFadingControlElementEventArgs)

        pnl_ControlContainer.Height = GetHeight(m_FadingControls)

        ' Unhandled exception when user clicks many texts quickly, so the sender is passed on.
        RaiseEvent ElementExpandedStateChanged(sender, e)


    End Sub

    ''' <summary>
    ''' Also attached to each element's VisibleChanged in AddElement, so hiding or showing an
    ''' element resizes the panel.
    ''' </summary>
    Private Sub CFadingControlContainer_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        pnl_ControlContainer.Height = GetHeight(m_FadingControls)

    End Sub

    ' When the form is rerendered (e.g. other form is shown on top), the controls are reset
    ' in some cases (with fading control in SystemInterface)
    Private Sub CFadingControlContainer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        pnl_ControlContainer.Height = GetHeight(m_FadingControls)
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns the member array itself. Each add, insert, remove or clear replaces it through
    ''' ReDim, so a reference held from here goes stale.
    ''' </summary>
    Public ReadOnly Property FadingElements() As CFadingControlElement()
        Get
            FadingElements = m_FadingControls
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = m_FadingControls.Length
        End Get
    End Property

#End Region

    Public Event ElementExpandedStateChanged(ByVal sender As Object, ByVal e As CFadingControlElement.CFadingControlElementEventArgs)

End Class
