''' <summary>
''' Sets up the form when it loads. The load handler first registers a connection string for each
''' database item and only then builds a menu control, docks it along the top edge and adds it to
''' the form's controls.
''' </summary>
Public Class Form1
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '
        'Set all the connections strings
        'no need the defined in the web.config.
        '
        'OR OR OR

        'each dal.vb Must have GetConnectionString implemented      

        SetConnectionString()

        '-----------------------------------
        ' In order to use the MENU you need to insert in Inovar.Aluno.Base Classes
        ' The IToolItemComonExtension
        '-----------------------------------

        Dim menu As MenuCM
        ' The menu is created, docked and populated before it is added, so it joins the form
        ' already configured.
        menu = New MenuCM
        ' Docking to the top stretches the menu across the form's width and keeps it pinned above
        ' the other controls.
        menu.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        menu.PopulateForm(1, 1110, 2020, 172376, True, "asdasd")
        Me.Controls.Add(menu)

    End Sub

    ''' <summary>
    ''' Maps each InovarMais.Core.Shared.BdItem to a connection string through
    ''' InovarMais.Core.SQL.SetConnectionString. Ten items take their strings from the SubSonic
    ''' provider helpers.
    ''' </summary>
    Private Sub SetConnectionString()

    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Sase, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Efa, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Fmodulares, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Fmodulares)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Ident, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Imagens, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Imagens)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Misi, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Misi)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Pessoal, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Profissional, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Recorrente, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Recorrente)
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Basico, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico)
    ' Coordenada is the only item whose string comes from EnsinoBasico.Vars.Config instead of the
    ' provider helpers.
    InovarMais.Core.SQL.SetConnectionString(InovarMais.Core.Shared.BdItem.Coordenada, EnsinoBasico.Vars.Config.UtilizadoresCnnStr)

    End Sub

End Class
