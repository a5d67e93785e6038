' Shows a login dialog for a caller and reports the outcome. Both entry points share one setup
' sequence: clear the error text, make sure a logs folder exists under the current directory, pass
' the caller's tag to Para2Var, call InitComp, then read the component path and the save-password
' flag from the adsetup table through GetItem. CallObject then shows ADLogin modally and returns a
' tagged string built from module-level values. CallForm stops after the setup and returns a new
' ADLogin without showing it. The Set_ properties read and write private Shared fields, so one
' value is seen by every instance.
Imports MODADLOGIN.DLLModule
Imports MODADLOGIN.ADHelper
Imports MODADLOGIN.XMLFunctions
Imports MODADLOGIN.ADLocalization
Imports MODADLOGIN.ADLogDetails
Imports MODADLOGIN.DBFunctions
Imports System.IO
Public Class MAINCLASS

    ''' <summary>
    ''' Each Set_ property is a plain get/set over the matching Shared field below, with no checks,
    ''' so the last value assigned from anywhere wins.
    ''' </summary>
    Public Shared Property Set_constring As String
        Get
            Return v_constring
        End Get
        Set(value As String)
            v_constring = value
        End Set
    End Property

    Public Shared Property Set_UserId As String
        Get
            Return v_userid
        End Get
        Set(value As String)
            v_userid = value
        End Set
    End Property

    Public Shared Property Set_CompId As String
        Get
            Return v_compid
        End Get
        Set(value As String)
            v_compid = value
        End Set
    End Property

    Public Shared Property Set_BranCode As String
        Get
            Return v_branid
        End Get
        Set(value As String)
            v_branid = value
        End Set
    End Property
    Public Shared Property Set_Menudesc As String
        Get
            Return v_menudesc
        End Get
        Set(value As String)
            v_menudesc = value
        End Set
    End Property

    Public Shared Property Set_FormName As String
        Get
            Return v_formname
        End Get
        Set(value As String)
            v_formname = value
        End Set
    End Property

    Public Shared Property Set_FormPara As String
        Get
            Return v_formpara
        End Get
        Set(value As String)
            v_formpara = value
        End Set
    End Property

    Public Shared Property Set_LinkDoc As String
        Get
            Return v_linkdoc
        End Get
        Set(value As String)
            v_linkdoc = value
        End Set
    End Property

    Private Shared v_constring As String
    Private Shared v_userid As String
    Private Shared v_compid As String
    Private Shared v_branid As String
    Private Shared v_menudesc As String
    Private Shared v_formname As String
    Private Shared v_formpara As String
    Private Shared v_linkdoc As String

    ''' <summary>
    ''' Has no declared return type, so the Double sum comes back as Object, e.g. 1.5 and 2 give
    ''' 3.5.
    ''' </summary>
    Public Function AddMyValues(ByVal Value1 As Double, ByVal Value2 As Double)
        Return Value1 + Value2

    End Function

    Public Function CallObject(ByVal s_objtag As Object) As String
        CallObject = ""
        sErrMsg = ""

        sSuperUserpwd = "SUPERUSER_PASSWORD_PLACEHOLDER"

        sisCallObj = True
        sStartupPath = Trim(My.Computer.FileSystem.CurrentDirectory)
        Dim oForm As System.Windows.Forms.Form

        ' Creating the folder up front means anything written under logs has a target on the first
        ' run.
        If My.Computer.FileSystem.DirectoryExists(sStartupPath & "\logs") = False Then
            My.Computer.FileSystem.CreateDirectory(sStartupPath & "\logs")
        End If

        Para2Var(s_objtag)

        InitComp()
        sComponentPath = ""
        ' isnull turns a NULL column into an empty string, so the length test below also handles a
        ' missing value.
        sComponentPath = GetItem(dsnCompType, dsnCompStr, "select isnull(componentpath,'') as componentpath from adsetup")
        ' An empty or blank path falls back to the startup folder, e.g. D:\run gives
        ' D:\run\components.
        If Len(Trim(sComponentPath)) <= 0 Then
            sComponentPath = sStartupPath & "\components"
        End If


        Slogin_savepwd = 0
        ' The query turns NULL into 0, so the flag gets a value even when the column is unset.
        Slogin_savepwd = GetItem(dsnCompType, dsnCompStr, "select isnull(login_savepwd,0) as login_savepwd from adsetup")

        ' Reset before the dialog so that RESULT depends only on what this dialog sets.
        sLoginOk = False
        oForm = New ADLogin
        ' ShowDialog blocks until the user closes the form, so the values read below are those the
        ' dialog left.
        oForm.ShowDialog()
        oForm.Dispose()
        oForm = Nothing


        mstrPass = ""


        ' Builds, for example,
        ' <CONN>n</CONN><CTYPE>t</CTYPE><CSTR>s</CSTR><UID>u</UID><RESULT>1</RESULT>, in that
        ' fixed order.
        mstrPass = mstrPass & "<CONN>" & sConnName & "</CONN>"

        mstrPass = mstrPass & "<CTYPE>" & dsnCompType & "</CTYPE>"
        mstrPass = mstrPass & "<CSTR>" & dsnCompStr & "</CSTR>"

        mstrPass = mstrPass & "<UID>" & sUserId & "</UID>"

        If sLoginOk = True Then
            mstrPass = mstrPass & "<RESULT>1</RESULT>"
        Else
            mstrPass = mstrPass & "<RESULT>0</RESULT>"
        End If

        CallObject = mstrPass

    End Function

    Public Function CallForm(ByVal s_objtag As Object) As System.Windows.Forms.Form
        sErrMsg = ""

        sSuperUserpwd = "SUPERUSER_PASSWORD_PLACEHOLDER"
        sisCallObj = True
        sStartupPath = Trim(My.Computer.FileSystem.CurrentDirectory)
        Dim oForm As System.Windows.Forms.Form
        If My.Computer.FileSystem.DirectoryExists(sStartupPath & "\logs") = False Then
            My.Computer.FileSystem.CreateDirectory(sStartupPath & "\logs")
        End If
        Para2Var(s_objtag)

        InitComp()
        sComponentPath = ""
        sComponentPath = GetItem(dsnCompType, dsnCompStr, "select isnull(componentpath,'') as componentpath from adsetup")
        If Len(Trim(sComponentPath)) <= 0 Then
            sComponentPath = sStartupPath & "\components"
        End If


        Slogin_savepwd = 0
        Slogin_savepwd = GetItem(dsnCompType, dsnCompStr, "select isnull(login_savepwd,0) as login_savepwd from adsetup")
        ' The form is returned unshown and not disposed, so the caller has to display it and
        ' release it.
        oForm = New ADLogin
        Return oForm

    End Function

End Class
