''' <summary>
''' A type that temporarily "freezes" a form, by covering its client area with
''' a snapshot of exactly its height, width, and location.
''' </summary>
Public Class FormFreezer
    Implements IDisposable

    ' Keep a reference to the form provided by the caller
    Private _form As System.Windows.Forms.Form

    ' The picture box holding the snapshot of the form
    Private _pictureBox As System.Windows.Forms.PictureBox

    ' When is frozen, this tracks the number of "freeze" calls minus the number of "unfreeze" calls
    Private _freezeCount As Integer = 0

    ''' <summary>
    ''' Creates a new FormFreezer, and freezes the supplied form.
    ''' </summary>
    ''' <param name="form">The form to freeze</param>
    ''' <param name="freezeIt">When <i>True</i> the form is frozen immediately</param>
    Public Sub New(ByVal form As Form, ByVal freezeIt As Boolean)
        _form = form
        If freezeIt Then Me.Freeze()
    End Sub

    ''' <summary>
    ''' Freezes the form provided by our constructor.
    ''' </summary>
    Public Sub Freeze()
        ' If we're freezing an already frozen freezer, increment our "freeze count" and get out
        _freezeCount += 1
        ' The counter goes up before this test, so nested Freeze calls take only one snapshot, and
        ' each of them needs a matching Unfreeze.
        If _freezeCount > 1 Then
            Exit Sub
        End If

        Me._pictureBox = New PictureBox
        ' AutoSize makes the picture box take the bitmap's size, so it covers exactly the client
        ' area.
        Me._pictureBox.SizeMode = PictureBoxSizeMode.AutoSize

        Dim formGraphics As Graphics = Me._form.CreateGraphics
        Dim imageGraphics As Graphics
        With Me._form.ClientRectangle
            ' The form's Graphics is used only to give the bitmap matching resolution. After that
            ' it can be disposed.
            Me._pictureBox.Image = New Bitmap(.Width, .Height, formGraphics)
            formGraphics.Dispose()

            imageGraphics = System.Drawing.Graphics.FromImage(Me._pictureBox.Image)
            ' This copies screen pixels at the client area's screen position, so whatever is on
            ' screen there is captured, including any window overlapping the form.
            imageGraphics.CopyFromScreen(Me._form.PointToScreen(New Point(.Left, .Top)), New Point(0, 0), New Size(.Width, .Height))
            imageGraphics.Dispose()
        End With

        ' The picture box stays at location 0,0 of the client area. Bringing it to front puts it
        ' above every existing control.
        Me._form.Controls.Add(Me._pictureBox)
        Me._pictureBox.BringToFront()
    End Sub

    ''' <summary>
    ''' Unfreezes the form provided by our constructor.
    ''' </summary>
    ''' <param name="force">When <i>True</i> ignores the number of previous calls to <see cref="Freeze" /> or <see cref="Unfreeze" /></param>
    Public Sub Unfreeze(ByVal force As Boolean)

        ' If we're unfreezing something that's not frozen, get out
        If (_freezeCount = 0) Then
            ' An Unfreeze without a pending Freeze does nothing, so extra calls cannot make the
            ' count negative.
            Exit Sub
        End If

        Me._freezeCount -= 1

        ' If we're forcing an "Unfreeze" of the freezer, then ensure that we do not have an
        ' inadvertently large number even if we've made multiple calls to "Freeze"
        If (force) Then
            ' Force drops every pending Freeze, so the snapshot is always removed below.
            Me._freezeCount = 0
        End If

        ' If other code that has called the "Freeze" method has not yet "Unfrozen" the freezer,
        ' then "force" must be used (if appropriate) to unfreeze and the snapshot is not dumped.
        If (Me._freezeCount > 0) Then
            Exit Sub
        End If

        ' Disposing the picture box removes it from the form's controls and uncovers the form.
        Me._pictureBox.Dispose()
        Me._pictureBox = Nothing

    End Sub

    ''' <summary>
    ''' Gets or sets whether we are currently frozen.
    ''' </summary>
    ''' <remarks>
    ''' Since it is possible to have multiple calls to <see cref="Freeze" /> before an <see cref="Unfreeze" /> is called, this property tells users of the class
    ''' that <see cref="Unfreeze" /> does not (necessarily) need to be called.
    ''' </remarks>
    Public Property IsFrozen() As Boolean
        Get
            Return (Me._freezeCount > 0)
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' IDisposable
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Disposing always forces the unfreeze, whatever the count.
            Unfreeze(True)
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' IDisposable
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
