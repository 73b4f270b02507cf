/*
 * Checks that CDtmMain's About box shows only the label before a runtime context is attached and
 * the label with the four-part assembly version afterwards, answering each box with OK.
 */
using System.Windows.Forms;
using IKS.DTM.FDT.Runtime;
using Xunit;

namespace ha3fd000_1_00.Tests
{
    public class CDtmMainTests
    {
        [Fact]
        public void AboutDialogShowsTheVersionOnceARuntimeContextIsAttached()
        {
            var dtm = new CDtmMain();
            string version = typeof(CDtmMain).Assembly.GetName().Version.ToString(4);

            // Created before the first AboutDialog call so that its timer is already running to
            // close each modal box as it opens.
            using (var answer = new MessageBoxAnswer(DialogResult.OK))
            {
                dtm.AboutDialog();
                dtm.AttachRTContext(new CRTContext());
                dtm.AboutDialog();

                Assert.Equal(new[] { "IKS DTM Version: ", "IKS DTM Version: " + version }, answer.Texts);
                Assert.Equal(new[] { "About IKS DTM", "About IKS DTM" }, answer.Captions);
            }
        }
    }
}
