using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using Xunit;

namespace ExternalConnector.Tests
{
    public class ProfileTests : IDisposable
    {
        private readonly string store = Path.Combine(Path.GetTempPath(), "edc-credentials-" + Guid.NewGuid().ToString("N"));

        public ProfileTests()
        {
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", store);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("CREDENTIAL_STUB_ROOT", null);
            if (Directory.Exists(store)) Directory.Delete(store, true);
        }

        [Fact]
        public void ProfileAddedInManagedProfilesIsListedReadBackAndRemoved()
        {
            Ui.Run(() =>
            {
                ManagedProfiles dialog = new ManagedProfiles();
                ListBox list = Ui.Get<ListBox>(dialog, "lstProfiles");
                Assert.Empty(list.Items);

                Ui.WhenShown(f => f is NewUserProfile, f =>
                {
                    Ui.Get<TextBox>(f, "txtUserName").Text = @"CONTOSO\alice";
                    Ui.Get<TextBox>(f, "txtPassword").Text = "s3cret!";
                    Ui.Get<Button>(f, "btnOk").PerformClick();
                });
                Ui.Click(dialog, "btnProfileAdd_Click");
                Assert.Equal(new object[] { @"CONTOSO\alice" }, list.Items.Cast<object>());

                NetworkCredential credential = Assert.IsType<NetworkCredential>(new ProfileManager().GetNetworkCredential(@"CONTOSO\alice"));
                Assert.Equal("CONTOSO", credential.Domain);
                Assert.Equal("alice", credential.UserName);
                Assert.Equal("s3cret!", credential.Password);

                list.SelectedIndex = 0;
                Ui.AnswerMessageBox("Yes");
                Ui.Click(dialog, "btnProfileRemove_Click");
                Assert.Empty(list.Items);
                Assert.False(new ProfileManager().IsProfileExists(@"CONTOSO\alice"));
                Assert.Same(CredentialCache.DefaultCredentials, new ProfileManager().GetNetworkCredential(@"CONTOSO\alice"));
            });
        }

        [Fact]
        public void AddingAProfileTwiceKeepsTheFirstPassword()
        {
            ProfileManager profiles = new ProfileManager();
            Assert.True(profiles.AddProfile("bob", "first"));
            Assert.False(profiles.AddProfile("bob", "second"));
            Assert.Equal("first", ((NetworkCredential)profiles.GetNetworkCredential("bob")).Password);
            Assert.Equal(new[] { "bob" }, profiles.GetProfiles());
        }
    }
}
