' A user control for choosing optional search criteria: department, duration, group, employee ID
' range, nationality, religion and job. Each criterion has a checkbox that shows or hides its
' input, and public properties expose both the checkbox states and the chosen values, so a host
' page can read or preset the filters. Page_Load applies checkbox-driven visibility on every
' request and fills the dropdowns only on the first one. Each CheckedChanged handler then
' re-applies the rule for the one box that was toggled.
Partial Public Class Search_CRI
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The firm criterion is tied to the department checkbox and dropdown, not to a control named
    ''' after firms.
    ''' </summary>
    Public Property Ch_Firm_ID() As Boolean
        Get
            Return ChDepartment.Checked
        End Get
        Set(ByVal value As Boolean)
            ChDepartment.Checked = value
        End Set
    End Property
    Public Property Ch_dur_ID() As Boolean
        Get
            Return ChDuration.Checked
        End Get
        Set(ByVal value As Boolean)
            ChDuration.Checked = value
        End Set
    End Property
    Public Property Ch_Group_ID() As Boolean
        Get
            Return ChGroup.Checked
        End Get
        Set(ByVal value As Boolean)
            ChGroup.Checked = value
        End Set
    End Property
    Public Property Ch_EmpId() As Boolean
        Get
            Return chEmpId.Checked
        End Get
        Set(ByVal value As Boolean)
            chEmpId.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the Chnationality checkbox; its value comes from national_ID.
    ''' </summary>
    Public Property Ch_nationalID() As Boolean
        Get
            Return Chnationality.Checked
        End Get
        Set(ByVal value As Boolean)
            Chnationality.Checked = value
        End Set
    End Property

    Public Property Ch_Religion() As Boolean
        Get
            Return CReligion.Checked
        End Get
        Set(ByVal value As Boolean)
            CReligion.Checked = value
        End Set
    End Property

    Public Property Ch_Job() As Boolean
        Get
            Return CJob.Checked
        End Get
        Set(ByVal value As Boolean)
            CJob.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the Item value of the chosen nationality, not its display name; a preset value
    ''' should match one of the values getdata loads.
    ''' </summary>
    Public Property national_ID() As String
        Get
            Return cmbnationality.SelectedValue
        End Get
        Set(ByVal Value As String)
            cmbnationality.SelectedValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The upper end of the employee ID range, returned as raw text with no parsing or check that
    ''' it is not below EmpId_From.
    ''' </summary>
    Public Property EmpId_To() As String
        Get
            Return txtEmpIdTo.Text
        End Get
        Set(ByVal Value As String)
            txtEmpIdTo.Text = Value
        End Set
    End Property
    Public Property EmpId_From() As String
        Get
            Return txtEmpIdFrom.Text
        End Get
        Set(ByVal Value As String)
            txtEmpIdFrom.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other dropdown properties, this yields the value field named in getdata (Group_id
    ''' here) as a string.
    ''' </summary>
    Public Property Group_ID() As String
        Get
            Return cmbGroup.SelectedValue
        End Get
        Set(ByVal Value As String)
            cmbGroup.SelectedValue = Value
        End Set
    End Property
    Public Property Duration_Id() As String
        Get
            Return cmbDuration.SelectedValue
        End Get
        Set(ByVal Value As String)
            cmbDuration.SelectedValue = Value
        End Set
    End Property
    Public Property Firm_ID() As String
        Get
            Return cmbDepartment.SelectedValue
        End Get
        Set(ByVal Value As String)
            cmbDepartment.SelectedValue = Value
        End Set
    End Property
    Public Property Religion_ID() As String
        Get
            Return cmb_religion.SelectedValue
        End Get
        Set(ByVal Value As String)
            cmb_religion.SelectedValue = Value
        End Set
    End Property

    Public Property Job_ID() As String
        Get
            Return cmb_job.SelectedValue
        End Get
        Set(ByVal Value As String)
            cmb_job.SelectedValue = Value
        End Set
    End Property


    ''' <summary>
    ''' Binds each dropdown to a query, with the second argument as the value field and the third
    ''' (always Name_a) as the shown text.
    ''' </summary>
    Public Sub getdata()
        T11_AdoDB.FillDropDownList(Me.cmbDepartment, "Select * from Firms Order By Firm_Code", "Firm_id", "Name_a", "")
        T11_AdoDB.FillDropDownList(Me.cmbnationality, "Select * from LNational", "National_id", "Name_a", "")
        T11_AdoDB.FillDropDownList(Me.cmbGroup, "Select * from Table_02 Order By Group_id", "Group_id", "Name_a", "")
        T11_AdoDB.FillDropDownList(Me.cmbDuration, "Select * from Times_a  Order By Dur_id", "Dur_id", "Name_a", "")
        ' Job and religion share the Lists table and are told apart only by List_id, 1 for jobs
        ' and 8 for religions.
        T11_AdoDB.FillDropDownList(Me.cmb_job, "Select * from Lists where List_id =1 order by Item_id", "Item_id", "Name_a", "")
        T11_AdoDB.FillDropDownList(Me.cmb_religion, "Select * from Lists where List_id =8 order by Item_id", "Item_id", "Name_a", "")

    End Sub

    ''' <summary>
    ''' Posted checkbox values are already loaded when Load runs, so visibility matches the state
    ''' the user submitted even before any CheckedChanged event fires.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.cmbDuration.Visible = Me.ChDuration.Checked
        Me.cmbDepartment.Visible = Me.ChDepartment.Checked
        Me.cmbGroup.Visible = Me.ChGroup.Checked
        ' The employee ID criterion hides a whole panel because it has two text boxes (From and
        ' To), not one dropdown.
        Me.pnlEmpId.Visible = Me.chEmpId.Checked
        Me.cmbnationality.Visible = Me.Chnationality.Checked
        Me.cmb_religion.Visible = Me.CReligion.Checked
        Me.cmb_job.Visible = Me.CJob.Checked
        ' Lists are filled only on the first request, so a later postback does not rebuild them.
        If Not IsPostBack Then
            getdata()
        End If
    End Sub

    ''' <summary>
    ''' Runs after Page_Load when ChDuration's state changed; it sets the same visibility that Load
    ''' already applied.
    ''' </summary>
    Protected Sub ChDuration_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChDuration.CheckedChanged
        Me.cmbDuration.Visible = Me.ChDuration.Checked
    End Sub

    Protected Sub ChDepartment_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChDepartment.CheckedChanged
        Me.cmbDepartment.Visible = Me.ChDepartment.Checked
    End Sub

    Protected Sub ChGroup_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChGroup.CheckedChanged
        Me.cmbGroup.Visible = Me.ChGroup.Checked
    End Sub

    Protected Sub chEmpId_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chEmpId.CheckedChanged
        Me.pnlEmpId.Visible = Me.chEmpId.Checked
    End Sub

    Protected Sub Chnationality_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Chnationality.CheckedChanged
        Me.cmbnationality.Visible = Me.Chnationality.Checked
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to CReligion and toggles the religion dropdown.
    ''' </summary>
    Protected Sub cbUnchecked_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CReligion.CheckedChanged
        Me.cmb_religion.Visible = Me.CReligion.Checked
    End Sub

    Protected Sub CJob_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CJob.CheckedChanged

        ' Last of the seven toggle handlers, keeping cmb_job visible only while CJob is checked.
        Me.cmb_job.Visible = Me.CJob.Checked
    End Sub
End Class
