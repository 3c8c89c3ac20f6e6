using System.Windows.Forms;
using Xunit;

namespace ExternalConnector.Tests
{
    public class TaskOptionsTests
    {
        [Fact]
        public void OkReturnsTheChosenConnectionType()
        {
            Ui.Run(() =>
            {
                TaskOptions options = new TaskOptions();
                Ui.WhenShown(f => f == options, f =>
                {
                    Ui.Get<RadioButton>(f, "rdbExchgtoSP").Checked = true;
                    Ui.Get<Button>(f, "btnOk").PerformClick();
                });
                Assert.Equal(DialogResult.OK, options.ShowDialog());
                Assert.Equal("exchgtosp", options.taskSelector);
            });
        }
    }
}
