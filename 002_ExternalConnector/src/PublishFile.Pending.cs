/*
 * Placeholder for the export step, PublishFile (PublishFile.cs), which is not in the build yet: it
 * needs frmSPDetails.PullData and listPublish, written by other helpers. Until it builds, the
 * runner's publish and export calls (TempTaskRunner.4 and .7) reach this class, which refuses them;
 * the runner logs the refusal and finishes the run. Delete this file when PublishFile.cs builds.
 */
using System;
using System.Net;

namespace ExternalConnector
{
    public class PublishFile
    {
        public void publish(string dataSource, string connString, string selectStatement, int sourceIndex, int publishFormat, string pubUrl, string listName, string fileName, string overwriteConditions, PublishAuthTypes authSettings, bool exportChecked, string exportPath, bool publishtoLibrary)
        {
            throw new NotSupportedException("The export step (PublishFile) is not in the build yet.");
        }

        public void listPublish(string srcUrl, string srcAuthType, string srcList, string srcUserName, string srcCredType, int publishFormat, string pubUrl, string listName, string fileName, string overwriteConditions, PublishAuthTypes authSettings, CookieCollection cookies, bool exportChecked, string exportPath, bool publishtoLibrary)
        {
            throw new NotSupportedException("The export step (PublishFile) is not in the build yet.");
        }
    }
}
