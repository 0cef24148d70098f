/*
 * Keeps an in-memory list of tutor users and saves it to Users.xml under the app-data "Users"
 * folder. It also keeps one "<name>.xml" file per user holding typing metrics, capped at the
 * newest 100 entries. LoadUsers fills the list from disk, or seeds it with the current Windows
 * account through AddFirstUser. Every change to the list goes through AddUser or DeleteUser, which
 * rewrite the whole file through SaveUsers. Metrics are appended by SaveMetrics and read back by
 * GetMetrics into a UserMetric. Reads and writes of the users file share userLock, and reads and
 * writes of metrics files share metricsLock.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Claims;
using System.Security.Principal;
using System.Xml;
using System.Xml.Linq;

namespace TypingTutor.Utils
{
    public static class UserUtils
    {
        /// <summary>
        /// Returns the backing list itself, so anything a caller adds or removes changes the shared
        /// state directly, without saving.
        /// </summary>
        public static List<UserItem> Users => _users;
        public static int UserCount => _users.Count;
        /// <summary>
        /// Held only in memory; nothing in this class reads, persists or validates the selection.
        /// </summary>
        public static UserItem SelectedUser
        {
            get => _selectedUser;
            set => _selectedUser = value;
        }
        private static List<UserItem> _users = new List<UserItem>();
        private static UserItem _selectedUser = null;
        private static readonly object userLock = new object();
        private static readonly object metricsLock = new object();

        /// <summary>
        /// Name comparison is case-insensitive, so "Alice" matches "ALICE". Any exception, such as
        /// a null argument or a null Name, is reported as "not found" rather than thrown.
        /// </summary>
        public static bool IsUserExists(string user)
        {
            try
            {
                foreach (UserItem item in Users)
                {
                    if (item.Name.ToLower() == user.ToLower())
                        return true;
                }
                return false;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Uses the same case-insensitive match as IsUserExists and returns the first match. Unlike
        /// that method, it does not catch exceptions.
        /// </summary>
        public static UserItem? GetUser(string user)
        {
            foreach (UserItem item in Users)
            {
                if (item.Name.ToLower() == user.ToLower())
                    return item;
            }
            return null;
        }

        public static string GetCurrentWindowsUser()
        {
            try
            {
                string user = Environment.UserName;
                if (string.IsNullOrWhiteSpace(user))
                {
                    try
                    {
                        user = WindowsIdentity.GetCurrent().Name;
                    }
                    catch { }
                }
                return user.Trim().Replace("\n", string.Empty).Replace("\r", string.Empty);
            }
            catch { return string.Empty; }
        }

        /// <summary>
        /// Creates the Users folder on demand so that callers can write to the returned path
        /// straight away.
        /// </summary>
        public static string GetUsersFilePath()
        {
            string folderPath = Path.Combine(FileUtils.GetAppDataPath(), "Users");
            if (!Directory.Exists(folderPath))
                Directory.CreateDirectory(folderPath);
            return Path.Combine(folderPath, "Users.xml");
        }

        /// <summary>
        /// The user name is used as the file name as it stands, so renaming a UserItem detaches it
        /// from its existing metrics file.
        /// </summary>
        public static string GetUserMetricsFilePath(string user)
        {
            string folderPath = Path.Combine(FileUtils.GetAppDataPath(), "Users");
            if (!Directory.Exists(folderPath))
                Directory.CreateDirectory(folderPath);
            return Path.Combine(folderPath, user + ".xml");
        }


        /// <summary>
        /// If the file is missing, the list is not cleared, and only the first-user seeding runs.
        /// Any failure that escapes is rethrown as an ApplicationException whose text includes the
        /// original message.
        /// </summary>
        public static void LoadUsers()
        {
            try
            {
                string filePath = GetUsersFilePath();
                if (!File.Exists(filePath))
                {
                    AddFirstUser();
                    return;
                }

                Users.Clear();
                lock (userLock)
                {
                    try
                    {
                        // There are three read attempts in turn: first a shared-read stream, then
                        // a direct load by path after a 500 ms pause, then a shared stream loaded
                        // without a reader. Only the exception from the last attempt reaches the
                        // outer catch.
                        using (FileStream fs = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        {
                            using (StreamReader reader = new StreamReader(fs))
                            {
                                XmlDocument xmlDocument = new XmlDocument();
                                xmlDocument.Load(reader);
                                LoadUsers(xmlDocument);
                            }
                        }
                    }
                    catch
                    {
                        try
                        {
                            System.Threading.Thread.Sleep(500);

                            XmlDocument xmlDocument = new XmlDocument();
                            xmlDocument.Load(filePath);
                            LoadUsers(xmlDocument);
                        }
                        catch
                        {
                            using (FileStream fs = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                            {
                                XmlDocument xmlDocument = new XmlDocument();
                                xmlDocument.Load(fs);
                                LoadUsers(xmlDocument);
                            }
                        }
                    }
                }

                // A file that parses but holds no user elements still ends up with a first user.
                if (Users.Count < 1)
                {
                    AddFirstUser();
                }
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Unable to load users " + ex.Message);
            }
        }

        /// <summary>
        /// Expects a "users" root element. Each child becomes a UserItem, and only a type attribute
        /// exactly equal to "System" makes it a System user; any other value or no value gives
        /// User. A missing name attribute yields an empty name.
        /// </summary>
        private static void LoadUsers(XmlDocument xmlDocument)
        {

            XmlNode rootNode = xmlDocument.SelectSingleNode("users");
            if (rootNode != null && rootNode.ChildNodes != null)
            {
                foreach (XmlNode node in rootNode.ChildNodes)
                {
                    string printer = "";
                    var apiType = UserTypes.User;
                    foreach (XmlAttribute attrib in node.Attributes)
                    {
                        if (attrib.Name == "name")
                        {
                            printer = attrib.Value;
                        }
                        else if (attrib.Name == "type" && attrib.Value == "System")
                        {
                            apiType = UserTypes.System;
                        }
                    }

                    UserItem item = new UserItem(printer, apiType);
                    Users.Add(item);
                }
            }
        }

        /// <summary>
        /// Adds the Windows account as a System user if it is not already listed. Only when no
        /// Windows name is available, and the list is empty, does it add "Anonymous" as a User.
        /// Both paths save immediately.
        /// </summary>
        public static void AddFirstUser()
        {
            string windowsUser = GetCurrentWindowsUser();
            if (!string.IsNullOrWhiteSpace(windowsUser))
            {
                if (!IsUserExists(windowsUser))
                    AddUser(windowsUser, UserTypes.System);
            }
            else if (UserCount < 1)
            {
                AddUser("Anonymous", UserTypes.User);
            }
        }

        /// <summary>
        /// Saves the whole list even when the name was a duplicate and nothing was added.
        /// </summary>
        public static void AddUser(string name, UserTypes userType = UserTypes.System)
        {
            AddUserNoSave(name, userType);
            SaveUsers();

        }

        /// <summary>
        /// The reserved name "user", in any case, is stored as "Unknown User". Duplicates are
        /// ignored without error, judged after that renaming, so adding "USER" twice leaves one
        /// "Unknown User".
        /// </summary>
        public static void AddUserNoSave(string name, UserTypes userType = UserTypes.System)
        {
            string userName = name;
            if (userName.ToLower() == "user")
                userName = "Unknown User";
            if (IsUserExists(userName)) return;

            UserItem item = new UserItem(userName, userType);
            Users.Add(item);
        }

        /// <summary>
        /// The metrics file is deleted before the user is removed from the list. If that deletion
        /// throws, the user stays in the list and the file is not rewritten.
        /// </summary>
        public static void DeleteUser(UserItem user)
        {
            if (user.Name.ToLower() == "user")
                throw new ApplicationException("Invalid user name");
            if (!IsUserExists(user.Name))
                throw new ApplicationException("User doesn't exists");

            DeleteMeasures(user);

            // List.Remove matches by reference, because UserItem does not override Equals. Pass
            // the instance taken from Users or GetUser, or the name check passes but nothing is
            // removed.
            Users.Remove(user);
            SaveUsers();
        }

        /// <summary>
        /// The whole file is rebuilt from the list on every save. StreamWriter overwrites the
        /// existing file. If that write fails, the error is logged and a second write is tried
        /// through XmlDocument.Save; a failure there is wrapped in an ApplicationException.
        /// </summary>
        public static void SaveUsers()
        {
            try
            {
                string filePath = GetUsersFilePath();

                lock (userLock)
                {
                    XmlDocument xmlDocument = new XmlDocument();
                    try
                    {
                        SaveUsers(xmlDocument);
                        try
                        {
                            using (StreamWriter writer = new StreamWriter(filePath))
                            {
                                xmlDocument.Save(writer);
                            }
                        }
                        catch (Exception ex)
                        {
                            LogUtils.Log(ex);
                            xmlDocument.Save(filePath);
                        }
                    }
                    finally
                    {
                        xmlDocument = null;
                    }
                }
            }
            catch (Exception ex)
            {

                throw new ApplicationException("Unable to save user " + ex.Message);
            }
        }

        /// <summary>
        /// Writes one "user" element per list entry, with name and type attributes. The type is the
        /// enum name, such as "System" or "User", which is the form LoadUsers reads back.
        /// </summary>
        private static void SaveUsers(XmlDocument xmlDocument)
        {
            XmlElement rootNode = xmlDocument.CreateElement("users");

            foreach (UserItem p in Users)
            {
                XmlElement printerNode = xmlDocument.CreateElement("user");

                XmlAttribute nameAttribute = xmlDocument.CreateAttribute("name");
                nameAttribute.Value = p.Name;
                printerNode.Attributes.Append(nameAttribute);

                XmlAttribute typeAttribute = xmlDocument.CreateAttribute("type");
                typeAttribute.Value = p.UserType.ToString();
                printerNode.Attributes.Append(typeAttribute);

                rootNode.AppendChild(printerNode);
            }
            xmlDocument.AppendChild(rootNode);
        }

        /// <summary>
        /// True for members of the Administrators, Power Users or System Operators roles. It is
        /// also true when any user claim contains the well-known SID of the built-in Administrators
        /// group. Any exception gives false.
        /// </summary>
        public static bool IsAdministrator()
        {
            try
            {
                using (WindowsIdentity identity = WindowsIdentity.GetCurrent())
                {
                    WindowsPrincipal principal = new WindowsPrincipal(identity);
                    if (principal.IsInRole(WindowsBuiltInRole.Administrator) || principal.IsInRole(WindowsBuiltInRole.PowerUser) || principal.IsInRole(WindowsBuiltInRole.SystemOperator))
                        return true;

                    List<Claim> list = new List<Claim>(principal.UserClaims);
                    var res = list.Find(p => p.Value.Contains("S-1-5-32-544"));
                    if (res != null) return true;

                    return false;
                }
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Reduces each session list to its mean. For example, wpms of 40, 50 and 60 gives 150 / 3
        /// = 50. An empty list gives 0 / 0, which is NaN in double arithmetic. Error strings are
        /// joined with no separator, so "ab" and "c" become "abc".
        /// </summary>
        public static void SaveMetrics(UserItem user, List<double> wpms, List<double> kpms, List<double> accuracies, int retypes, List<string> errors)
        {
            double avgWpm = 0;
            foreach (var wpm in wpms) avgWpm += wpm; avgWpm = avgWpm/wpms.Count;

            double avgKpm = 0;
            foreach (var kpm in kpms) avgKpm += kpm; avgKpm = avgKpm / kpms.Count;

            double avgAccuracy = 0;
            foreach (var accuracy in accuracies) avgAccuracy += accuracy; avgAccuracy = avgAccuracy / accuracies.Count;

            string strErrors = string.Empty;
            foreach (var error in errors) strErrors += error;

            SaveMetrics(user, avgWpm, avgKpm, avgAccuracy, retypes, strErrors);
        }

        /// <summary>
        /// Appends one metric entry to the user's file, creating the file with an XML declaration
        /// and a "metrics" root if it does not exist. The entry is added after the existing file
        /// has been trimmed.
        /// </summary>
        public static void SaveMetrics(UserItem user, double wpm, double kpm, double accuracy, int retypes, string errors)
        {
            try
            {
                lock (metricsLock)
                {
                    string filePath = GetUserMetricsFilePath(user.Name);

                    XmlDocument xmlDocument = new XmlDocument();
                    try
                    {

                        if (File.Exists(filePath))
                        {
                            xmlDocument.Load(filePath);

                            // remove old metrics
                            XmlNode nody = xmlDocument.SelectSingleNode("metrics");
                            // Keeps the file at no more than 100 entries by dropping the oldest,
                            // which sit first in document order. For example, 105 children gives
                            // 105 - 99 = 6 removed, leaving 99, and the new entry makes 100. A
                            // file without a "metrics" root makes nody null, and the resulting
                            // exception is wrapped below.
                            if (nody.ChildNodes.Count >= 100)
                            {
                                int count = nody.ChildNodes.Count - 99;
                                // The nodes are gathered first and removed afterwards, because
                                // removing while indexing the live ChildNodes list would shift the
                                // indices and skip nodes.
                                List<XmlNode> nodes = new List<XmlNode>();
                                for (int i=0; i<count; i++)
                                {
                                    nodes.Add(nody.ChildNodes[i]);
                                }

                                foreach (var xmlNode in nodes)
                                {
                                    nody.RemoveChild(xmlNode);
                                }
                            }
                        }
                        else
                        {
                            // Create the declaration.
                            var xmldecl = xmlDocument.CreateXmlDeclaration("1.0", "UTF-8", null);
                            // On a new document DocumentElement is null, so InsertBefore simply
                            // appends the declaration, and the root element then follows it.
                            var root = xmlDocument.DocumentElement;
                            xmlDocument.InsertBefore(xmldecl, root);

                            XmlElement rootNode = xmlDocument.CreateElement("metrics");
                            xmlDocument.AppendChild(rootNode);
                        }

                        XmlNode node = xmlDocument.SelectSingleNode("metrics");
                        AddMetrics(xmlDocument, node, wpm, kpm, accuracy, retypes, errors);
                        // Uses the same overwrite, log and retry sequence as SaveUsers.
                        try
                        {
                            using (StreamWriter writer = new StreamWriter(filePath))
                            {
                                xmlDocument.Save(writer);
                            }
                        }
                        catch (Exception ex)
                        {
                            LogUtils.Log(ex);
                            xmlDocument.Save(filePath);
                        }
                    }
                    finally
                    {
                        xmlDocument = null;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Unable to save user metrics " + ex.Message);
            }
        }

        /// <summary>
        /// The id is the local time to the minute, as a 12-digit number, so two saves within the
        /// same minute share an id. The numbers are written with the invariant culture, always with
        /// a "." decimal point, to match the invariant parsing in GetMetrics(XDocument).
        /// </summary>
        private static void AddMetrics(XmlDocument xDoc, XmlNode xmlNode, double wpm, double kpm, double accuracy, int retypes, string errors)
        {
            XmlElement newMetric = xDoc.CreateElement("metric");

            XmlAttribute newMetricAttrib = xDoc.CreateAttribute("id");
            newMetricAttrib.Value = DateTime.Now.ToString("yyyyMMddHHmm");

            newMetric.Attributes.Append(newMetricAttrib);
            xmlNode.AppendChild(newMetric);

            XmlElement wpmXE = xDoc.CreateElement("wpm");
            wpmXE.InnerText = wpm.ToString(CultureInfo.InvariantCulture);
            newMetric.AppendChild(wpmXE);

            XmlElement kpmXE = xDoc.CreateElement("kpm");
            kpmXE.InnerText = kpm.ToString(CultureInfo.InvariantCulture);
            newMetric.AppendChild(kpmXE);

            XmlElement retypeXE = xDoc.CreateElement("retype");
            retypeXE.InnerText = retypes.ToString();
            newMetric.AppendChild(retypeXE);

            XmlElement accuracyXE = xDoc.CreateElement("accuracy");
            accuracyXE.InnerText = accuracy.ToString(CultureInfo.InvariantCulture);
            newMetric.AppendChild(accuracyXE);

            XmlElement errorsXE = xDoc.CreateElement("errors");
            errorsXE.InnerText = errors;
            newMetric.AppendChild(errorsXE);
        }

        /// <summary>
        /// The "user" name check and the existence check throw inside the try, so they come out
        /// wrapped as "Unable to delete user metrics ...". When an exception message mentions 0x03,
        /// the file is cleaned and re-read instead of being deleted, and no error is raised.
        /// </summary>
        public static void DeleteMeasures(UserItem user)
        {
            try
            {
                if (user.Name.ToLower() == "user")
                    throw new ApplicationException("Invalid user name");
                if (!IsUserExists(user.Name))
                    throw new ApplicationException("User doesn't exists");
                string filePath = GetUserMetricsFilePath(user.Name);
                if (!File.Exists(filePath)) return;

                File.Delete(filePath);
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("0x03"))
                {
                    LogUtils.Log(ex);
                    ClearInvalidChars(GetUserMetricsFilePath(user.Name));
                }
                else
                    throw new ApplicationException("Unable to delete user metrics " + ex.Message);
            }
        }

        /// <summary>
        /// Builds the same path as GetUserMetricsFilePath but does not create the folder. It
        /// returns null when no metrics file exists. Load errors whose message mentions 0x03, the
        /// control character that ClearInvalidChars strips, trigger one cleanup-and-retry.
        /// </summary>
        public static UserMetric? GetMetrics(UserItem user)
        {
            string filePath = Path.Combine(FileUtils.GetAppDataPath(),  "Users",  user.Name + ".xml");
            try
            {
               return ReadMetric(filePath);
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("0x03"))
                {
                    LogUtils.Log(ex);
                    return ClearInvalidChars(filePath);
                }
                else
                    throw new ApplicationException("Unable to load metrics " + ex.Message);
            }
        }

        /// <summary>
        /// Retries the load in the same three-step way as LoadUsers, with a 100 ms pause. The parse
        /// runs under metricsLock so that it cannot interleave with SaveMetrics rewriting the file.
        /// </summary>
        private static UserMetric? ReadMetric(string path)
        {
            if (!File.Exists(path)) return null;

            UserMetric? userMetric = null;
            XDocument? xDoc = null;
            try
            {
                lock (metricsLock)
                {
                    try
                    {
                        using (FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        {
                            using (StreamReader reader = new StreamReader(fs))
                            {
                                xDoc = XDocument.Load(reader);
                            }
                        }
                    }
                    catch
                    {
                        try
                        {
                            System.Threading.Thread.Sleep(100);
                            xDoc = XDocument.Load(path);
                        }
                        catch
                        {
                            using (FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                                xDoc = XDocument.Load(fs);
                        }
                    }
                    userMetric = GetMetrics(xDoc);
                }
            }
            finally
            {
                xDoc = null;
            }


            return userMetric;
        }

        /// <summary>
        /// Strips the literal text "0x03", the raw U+0003 character and its "&amp;#x3;" character
        /// reference, then rewrites the file. The lock is released before ReadMetric takes it
        /// again. ReadMetric never calls back here, so a second failure is wrapped and thrown
        /// rather than retried.
        /// </summary>
        private static UserMetric? ClearInvalidChars(string path)
        {
            if (!File.Exists(path)) return null;
            try
            {
                lock (metricsLock)
                {
                    string txt = File.ReadAllText(path);
                    txt = txt.Replace("0x03", "").Replace("\u0003", "").Replace("&#x3;", "");

                    File.WriteAllText(path, txt);
                }
                return ReadMetric(path);
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Unable to clear and load metrics " + ex.Message);
            }
        }

        /// <summary>
        /// Entries are sorted by their numeric id, which puts them in time order. Unknown child
        /// elements are ignored. Values that fail to parse are logged and skipped, so the lists can
        /// differ in length and need not line up by index. A file without a "metrics" root throws.
        /// </summary>
        private static UserMetric? GetMetrics(XDocument xDocument)
        {
            List<double> wpms = new List<double>();
            List<double> kpms = new List<double>();
            List<double> accuracies = new List<double>();
            List<int> retypes = new List<int>();
            List<string> errors = new List<string>();
            var query = from element in xDocument.Element("metrics").Elements("metric")
                        orderby (long)element.Attribute("id")
                        select element;
            int count = query.Count();
            foreach (var element in query)
            {
                foreach (var subelement in element.Elements())
                {
                    if (subelement.Name == "wpm")
                    {
                        try
                        {
                            wpms.Add(double.Parse(subelement.Value, CultureInfo.InvariantCulture));
                        }
                        catch(Exception ex)
                        {
                            LogUtils.Log(ex);
                        }
                        continue;
                    }
                    if (subelement.Name == "kpm")
                    {
                        try
                        {
                            kpms.Add(double.Parse(subelement.Value, CultureInfo.InvariantCulture));
                        }
                        catch(Exception ex)
                        {
                            LogUtils.Log(ex);
                        }
                        continue;
                    }
                    if (subelement.Name == "accuracy")
                    {
                        try
                        {
                            accuracies.Add(double.Parse(subelement.Value, CultureInfo.InvariantCulture));
                        }
                        catch(Exception ex)
                        {
                            LogUtils.Log(ex);
                        }
                        continue;
                    }
                    if (subelement.Name == "retype")
                    {
                        try
                        {
                            retypes.Add(int.Parse(subelement.Value));
                        }
                        catch(Exception ex)
                        {
                            LogUtils.Log(ex);
                        }

                        continue;
                    }
                    if (subelement.Name == "errors")
                    {
                        try
                        {
                            errors.Add(subelement.Value);
                        }
                        catch (Exception ex)
                        {
                            LogUtils.Log(ex);
                        }
                        continue;
                    }
                }
            }

            return new UserMetric(wpms, kpms, accuracies, retypes, errors);
        }
    }

    /// <summary>
    /// Name and UserType are settable. A changed Name is not saved until SaveUsers runs, and it
    /// points to a different metrics file from then on.
    /// </summary>
    public class UserItem
    {
        public UserItem(string name, UserTypes userType = UserTypes.System)
        {
            Name = name;
            UserType = userType;
        }
        public string Name { get; set; }
        public UserTypes UserType { get; set; }   
    }

    /// <summary>
    /// Holds one list per measured quantity, each in chronological order as built by
    /// GetMetrics(XDocument). The constructor stores the lists passed in rather than copying them.
    /// </summary>
    public class UserMetric
    {
        public UserMetric(List<double> wpms, List<double> kpms, List<double> accuracies, List<int> retypes, List<string> erros)
        {
            Wpms = wpms; 
            Kpms = kpms; 
            Accuracies = accuracies;
            Retypes = retypes; 
            Erros = erros;
        }
        public List<double>? Wpms { get; set; }
        public List<double>? Kpms { get; set; }
        public List<double>? Accuracies { get; set; }
        public List<int>? Retypes { get; set; }
        public List<string>? Erros { get; set; }
    }
}
