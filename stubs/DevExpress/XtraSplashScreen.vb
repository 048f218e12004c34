' Plain stand-in for the DevExpress control suite: DevExpress.XtraSplashScreen.SplashScreenManager
' and DevExpress.XtraWaitForm.WaitForm. The wait form runs on a thread of its own, without owner.
Namespace DevExpress.XtraWaitForm

    ''' <summary>A small "please wait" window with a caption and a description line.</summary>
    Public Class WaitForm
        Inherits DevExpress.XtraEditors.XtraForm

        Private ReadOnly _description As New Label With {.Dock = DockStyle.Fill, .Text = "Cargando...", .TextAlign = ContentAlignment.MiddleLeft}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedSingle
            ControlBox = False
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
            TopMost = True
            ClientSize = New Size(320, 70)
            Padding = New Padding(10)
            Controls.Add(_description)
            Controls.Add(New Label With {.Dock = DockStyle.Top, .Height = 22, .Text = "Por favor espere", .Font = New Font(Font, FontStyle.Bold)})
        End Sub

        Public Overridable Sub SetDescription(description As String)
            _description.Text = description
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraSplashScreen

    Public Class SplashScreenManager
        Private ReadOnly _formType As Type
        Private _form As DevExpress.XtraWaitForm.WaitForm

        Private Sub New(formType As Type)
            _formType = formType
        End Sub

        ''' <summary>The manager of the last wait form asked for; Nothing before the first.</summary>
        Public Shared ReadOnly Property [Default] As SplashScreenManager

        ''' <summary>Creates a wait form of the given type and shows it. The parent form is not used as owner (it may never be shown).</summary>
        Public Shared Sub ShowForm(parentForm As Form, splashFormType As Type, useFadeIn As Boolean, useFadeOut As Boolean, throwExceptionIfAlreadyOpened As Boolean)
            If _Default IsNot Nothing AndAlso _Default.IsSplashFormVisible Then
                If throwExceptionIfAlreadyOpened Then Throw New InvalidOperationException("El formulario de espera ya está abierto.")
                Return
            End If
            _Default = New SplashScreenManager(splashFormType)
            _Default.ShowWaitForm()
        End Sub

        Public ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return _form IsNot Nothing
            End Get
        End Property

        ''' <summary>Shows the wait form with a message loop on its own thread, so it keeps painting while the caller works.</summary>
        Public Sub ShowWaitForm()
            If IsSplashFormVisible Then Return
            Using shown As New Threading.ManualResetEvent(False)
                Dim uiThread As New Threading.Thread(
                    Sub()
                        Dim form = CType(Activator.CreateInstance(_formType), DevExpress.XtraWaitForm.WaitForm)
                        AddHandler form.Shown, Sub()
                                                   _form = form
                                                   shown.Set()
                                               End Sub
                        Application.Run(form)
                    End Sub) With {.IsBackground = True}
                uiThread.SetApartmentState(Threading.ApartmentState.STA)
                uiThread.Start()
                shown.WaitOne()
            End Using
        End Sub

        Public Sub SetWaitFormDescription(description As String)
            If _form Is Nothing Then Return
            _form.Invoke(New Action(Sub() _form.SetDescription(description)))
        End Sub

        Public Sub CloseWaitForm()
            If _form Is Nothing Then Return
            Dim form = _form
            _form = Nothing
            form.Invoke(New Action(AddressOf form.Close))
        End Sub
    End Class

End Namespace
