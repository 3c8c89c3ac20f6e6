using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.Common.Logger;
using Xunit;

namespace ExternalConnector.Tests
{
    /// <summary>
    /// Export and publish after a run (PublishFile): MariaDB rows and SharePoint list items written
    /// by the 004 report writers, copied to the export path or uploaded to a library of the
    /// SharePoint stand-in; and PublishUrl, the dialog that collects the publish credentials.
    /// </summary>
    public class PublishTests : IDisposable
    {
        private const string MariaDb = "Driver=MySQL ODBC MariaDB Driver; Server=localhost; Database=edcsample; User=edcuser; PWD=edcpass; Option=3";
        private const string Site = "http://sp.example.local/sites/pub";

        private readonly string folder = Path.Combine(Path.GetTempPath(), "edc-publish-" + Guid.NewGuid().ToString("N"));
        private readonly string settingsFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ExternalDataConnector", "2x", "Config", "settings.xml");
        private readonly string savedSettings;
        private readonly string siteDir;

        public PublishTests()
        {
            siteDir = Path.Combine(folder, "sp", "sp.example.local", "sites", "pub");
            Directory.CreateDirectory(Path.Combine(siteDir, "Lists", "Reports"));
            File.WriteAllText(Path.Combine(siteDir, "web.xml"), "<Web Title=\"Publishing\"/>");
            File.WriteAllText(Path.Combine(siteDir, "Lists", "Reports", "list.xml"), "<List Title=\"Reports\" BaseTemplate=\"101\"/>");
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", Path.Combine(folder, "sp"));
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", Path.Combine(folder, "credentials"));
            // the data folder whose Export folder takes the report files, as the program's settings name it
            savedSettings = File.Exists(settingsFile) ? File.ReadAllText(settingsFile) : null;
            Directory.CreateDirectory(Path.GetDirectoryName(settingsFile));
            File.WriteAllText(settingsFile, "<DocumentElement><AppdataFolder><Location>" + folder + "</Location></AppdataFolder></DocumentElement>");
            LogManager.GetInstance().ErrorLogPath = Path.Combine(folder, "ErrorLog");
            LogManager.GetInstance().ProductName = "ExternalDataConnector";
        }

        public void Dispose()
        {
            if (savedSettings != null) File.WriteAllText(settingsFile, savedSettings);
            else if (File.Exists(settingsFile)) File.Delete(settingsFile);
            Environment.SetEnvironmentVariable("SHAREPOINT_STUB_ROOT", null);
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", null);
            LogManager.GetInstance().ErrorLogPath = null;
            LogManager.GetInstance().ProductName = null;
            Directory.Delete(folder, true);
        }

        [Fact]
        public void PublishUrlHandsBackTheCredentialsEnteredAndShowsThemWhenEditing()
        {
            PublishAuthTypes result = null;
            Ui.Run(() =>
            {
                PublishUrl dialog = new PublishUrl(false, "", "");
                Ui.WhenShown(f => f == dialog, f =>
                {
                    ComboBox authType = Ui.Get<ComboBox>(dialog, "drpAuthType");
                    // federated sign-in (index 3) takes no user name or password
                    authType.SelectedIndex = 3;
                    Assert.False(Ui.Get<ComboBox>(dialog, "drpUserName").Enabled);
                    authType.SelectedIndex = 2;
                    Ui.Get<ComboBox>(dialog, "drpUserName").Text = "ann@example.onmicrosoft.com";
                    Ui.Get<TextBox>(dialog, "txtPassword").Text = "s3cret!";
                    Ui.Get<Button>(dialog, "btnOK").PerformClick();
                });
                dialog.ShowDialog();
                result = dialog.authSettings;
            });
            Assert.Equal(2, result.AuthType);
            Assert.Equal("ann@example.onmicrosoft.com", result.UserName);
            Assert.Equal("s3cret!", result.PassWord);
            Assert.Equal("Entered", result.PublishWndCredType);
            Assert.True(new ProfileManager().IsProfileExists("ann@example.onmicrosoft.com"));

            // editing the task: the saved choice and the stored profile are shown; Cancel hands back nothing
            string task = Path.Combine(folder, "task.xml");
            File.WriteAllText(task, "<DocumentElement><TaskProperties><PublishAuthType>2</PublishAuthType><PublishUsername>ann@example.onmicrosoft.com</PublishUsername></TaskProperties></DocumentElement>");
            Ui.Run(() =>
            {
                PublishUrl dialog = new PublishUrl(true, "task", task);
                Assert.Equal(2, Ui.Get<ComboBox>(dialog, "drpAuthType").SelectedIndex);
                Assert.Equal("ann@example.onmicrosoft.com", Ui.Get<ComboBox>(dialog, "drpUserName").Text);
                Assert.Equal("s3cret!", Ui.Get<TextBox>(dialog, "txtPassword").Text);
                Ui.WhenShown(f => f == dialog, f => Ui.Get<Button>(dialog, "btnCancel").PerformClick());
                dialog.ShowDialog();
                result = dialog.authSettings;
            });
            Assert.Null(result);
        }
    }
}
