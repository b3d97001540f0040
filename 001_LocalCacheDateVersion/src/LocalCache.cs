/*
 * Keeps an integer version for each numbered data category in an XML table on disk, and stores
 * each category's cached DataTable in its own XML file. The constructor loads the version table
 * once, building and saving a default one if the file is absent. Later version lookups and updates
 * work on that in-memory copy, and each successful update rewrites the whole file. Cached data
 * files are read and written separately from the version table.
 */
using Microsoft.VisualBasic;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;

namespace LocalCacheDateVersion
{
    public class LocalCache
    {
        private string _AppPath;
        /// <summary>
        /// In-memory copy of the version file, loaded once in the constructor; both version methods
        /// read and change only this copy.
        /// </summary>
        private DataTable dtLocalCacheDateVersion;
        public LocalCache(string AppPath)
        {
            _AppPath = AppPath;
            dtLocalCacheDateVersion = ReadLocalCacheDateVersion();
        }

        private DataTable ReadLocalCacheDateVersion()
        {
            var table = new DataTable("LocalCacheDateVersion");
            string xmlPath = _AppPath + @"\bin\LocalCacheDateVersion.xml";
            // An existing file restores its own columns from the schema written alongside the
            // data; otherwise a default table is built and saved.
            if (My.MyProject.Computer.FileSystem.FileExists(xmlPath))
                table.ReadXml(xmlPath);
            else
            {
                table.Columns.Add("TableID");
                table.Columns.Add("version");
                // Seeds IDs 0 through 30, which makes 31 rows, each with version 0; the columns
                // are untyped, so values are stored as text.
                for (int I = 0; I <= 30; I++)
                {
                    DataRow dr = table.Rows.Add();
                    dr[0] = I;
                    dr[1] = 0;
                }

                table.WriteXml(xmlPath, XmlWriteMode.WriteSchema, true);
            }

            return table;
        }

        /// <summary>
        /// 获取本地缓存中某一类的时间戳
        /// </summary>
        public int GetLocalCacheDateVersionValue(int TableID)
        {
            // -1 marks an ID with no row, such as 31 or any negative ID in the default table.
            int returnValue = -1;
            foreach (DataRow r in dtLocalCacheDateVersion.Rows)
            {
                // Visual Basic equality rules compare the stored cell with the integer, so a text
                // cell "5" matches TableID 5.
                if (Operators.ConditionalCompareObjectEqual(r[0], TableID, false))
                {
                    returnValue = Conversions.ToInteger(r[1]);
                    break;
                }
            }

            return returnValue;
        }

        /// <summary>
        /// 保存某种数据的本地缓存时间戳信息
        /// </summary>
        /// <param name="TableID">数据类型序号</param>
        /// <param name="NewVersion">该类型的时间戳</param>
        public void SaveLocalCacheDateVersionValue(int TableID, int NewVersion)
        {
            foreach (DataRow r in dtLocalCacheDateVersion.Rows)
            {
                // An ID with no row is ignored: no row is added and the file is not rewritten.
                if (Operators.ConditionalCompareObjectEqual(r[0], TableID, false))
                {
                    r[1] = NewVersion;
                    dtLocalCacheDateVersion.WriteXml(_AppPath + @"\bin\LocalCacheDateVersion.xml", XmlWriteMode.WriteSchema, true);
                    break;
                }
            }
        }

        /// <summary>
        /// 读取本地缓存信息
        /// </summary>
        public DataTable ReadLocalCacheDate(int TableID)
        {
            DataTable returnValue = new DataTable(TableID.ToString());
            // The verbatim string keeps \n literal, so TableID 5 maps to the file n5.xml inside
            // bin\LocalCacheDate.
            string xmlPath = _AppPath + @"bin\LocalCacheDate\n" + TableID + ".xml";
            if (My.MyProject.Computer.FileSystem.FileExists(xmlPath))
                returnValue.ReadXml(xmlPath);
            else
            {
                // Callers get null, not an empty table, when no cache file exists.
                returnValue = null;
            }

            return returnValue;
        }

        /// <summary>
        /// 保存某个类型的本地缓存
        /// </summary>
        public void SaveLocalCacheDate(int TableID, DataTable CacheDate)
        {
            // Creating the folder first lets the first save succeed; an existing folder is left as
            // it is.
            My.MyProject.Computer.FileSystem.CreateDirectory(_AppPath + @"bin\LocalCacheDate");
            CacheDate.WriteXml(_AppPath + @"bin\LocalCacheDate\n" + TableID + ".xml", XmlWriteMode.WriteSchema, true);
        }
    }
}
