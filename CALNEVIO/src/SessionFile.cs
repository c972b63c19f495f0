/*
 * A file of the current session in the temporary folder. Its name starts with the session key, so
 * the files of two instances never meet; callers join FileName with Globals.TemporaryFilesPath.
 */
namespace CALNEVIO
{
    public class SessionFile
    {
        private readonly string _name;

        public SessionFile(string name)
        {
            _name = name;
        }

        /// <summary>
        /// "&lt;session key&gt;_&lt;name&gt;", with the session key read at each call.
        /// </summary>
        public string FileName => string.Format("{0}_{1}", Globals.SessionKey, _name);
    }
}
