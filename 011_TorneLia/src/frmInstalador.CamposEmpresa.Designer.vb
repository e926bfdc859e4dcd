Partial Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    Private WithEvents MunicipalityTextBox As Solar.Core.SolarTextBox_
    Private WithEvents txtxBairro As Solar.Core.SolarTextBox_
    Private WithEvents txtxEnder As Solar.Core.SolarTextBox_
    Private WithEvents txtxFant As Solar.Core.SolarTextBox_
    Private WithEvents txtxNome As Solar.Core.SolarTextBox_
    Private WithEvents MetroLabel23 As Solar.Core.SolarLabel
    Private WithEvents MetroLabel24 As Solar.Core.SolarLabel
    Private WithEvents MetroLabel27 As Solar.Core.SolarLabel
    Private WithEvents MetroLabel28 As Solar.Core.SolarLabel
    Private WithEvents MetroLabel29 As Solar.Core.SolarLabel
    Private WithEvents txtCEP As Solar.Core.SolarTextBox_
    Private WithEvents txtUF As Solar.Core.SolarTextBox_
    Private WithEvents MetroLabel21 As Solar.Core.SolarLabel
    Private WithEvents MetroLabel22 As Solar.Core.SolarLabel
    Private WithEvents txtIBGE As Solar.Core.SolarTextBox_
    Private WithEvents MetroLabel40 As Solar.Core.SolarLabel
    Private WithEvents txtFone As Solar.Core.SolarTextBox_
    Private WithEvents MetroLabel41 As Solar.Core.SolarLabel
    Private WithEvents SolarLabel1 As Solar.Core.SolarLabel
    Private WithEvents picFoto As System.Windows.Forms.PictureBox
    Private WithEvents ExitPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Private WithEvents txtCertificadoArquivo As Solar.Core.SolarTextBox_
    Private WithEvents txtCertificadoPIN As Solar.Core.SolarTextBox_
    Private WithEvents MetroLabel35 As Solar.Core.SolarLabel
    Private WithEvents SolarLabel2 As Solar.Core.SolarLabel
    Private WithEvents PictureBox15 As System.Windows.Forms.PictureBox
    Private WithEvents txtCertificadoDigitalThumbPrint As Solar.Core.SolarTextBox_
    Private WithEvents txtCertificadoDigital As Solar.Core.SolarTextBox_
    Private WithEvents txtCSCToken As Solar.Core.SolarTextBox_
    Private WithEvents txtIdentificadorCSC As Solar.Core.SolarTextBox_
    Private WithEvents MetroLabel34 As Solar.Core.SolarLabel
    Private WithEvents MetroLabel33 As Solar.Core.SolarLabel
    Private WithEvents txtResponsavel As Solar.Core.SolarTextBox_
    Private WithEvents txtNomeDaBasedeDados As Solar.Core.SolarTextBox_
    Private WithEvents txtCidade As Solar.Core.SolarTextBox_
    Private WithEvents WhatsAppTextBox As Solar.Core.SolarTextBox_
    Private WithEvents txtEmail As Solar.Core.SolarTextBox_
    Private WithEvents metroLabel16 As Solar.Core.SolarLabel
    Private WithEvents picFiscalOpen As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox16 As System.Windows.Forms.PictureBox
    Private WithEvents MetroLabel44 As Solar.Core.SolarLabel
    Public WithEvents txtPortaMysql As Solar.Core.SolarTextBox_

End Class
