/*
 * An ordered tree of keyed entries. Each node keeps the same Entry objects in a list, which fixes
 * their order, and in a dictionary, which looks them up by key. Additions and replacements go
 * through Put, and reordering goes through MoveTo, so the two collections stay in step. An entry
 * holds a string value, any object reference, or a child DataClass (a "thread"). SetThread and
 * ReStructure give a child its parent and key, and GetPath and LevelNo walk back up through those
 * links. Positions are 1-based. Query methods answer a missing key with "", -1, None or null,
 * while Thread and MoveTo throw.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace BelvoRo.Data
{
    /// <summary>
    /// ReStructure に渡すインスタンスの種類
    /// </summary>
    public enum InstanceCode : int
    {
        InstMaster = 1,
    }

    /// <summary>
    /// キー順を保つメモリ上の木構造データ（値・参照・スレッド）
    /// </summary>
    [Serializable]
    public class DataClass
    {
        /// <summary>
        /// Several names share one value: Data, StringData, String, Str, Value and eData are all 0,
        /// and Thread, eThread and Array are all 2. A comparison with eDataType.Data therefore
        /// matches an entry stored under any of the 0-valued names.
        /// </summary>
        public enum eDataType : int
        {
            None = -1,
            Data = 0,
            StringData = 0,
            String = 0,
            Str = 0,
            Value = 0,
            eData = 0,
            Thread = 2,
            eThread = 2,
            Array = 2,
            Reference = 3,
        }

        public enum eSortOrder : int
        {
            Ascending = 0,
            Descending = 1,
        }

        public enum eItemType : int
        {
            Data = 0,
            Key = 1,
        }

        public enum eSortType : int
        {
            Natural = 0,
            String = 1,
            Numeric = 2,
        }

        public delegate void DelegateVisit(DataClass vObj);

        /// <summary>
        /// Entry is a reference type, so changing Type or Value through mIndex also changes the
        /// copy seen through mEntries.
        /// </summary>
        [Serializable]
        private class Entry
        {
            public string Key;
            public eDataType Type;
            public object Value;
        }

        /// <summary>
        /// mEntries gives the order and the 1-based positions. mIndex maps each key to the same
        /// Entry object. Both must hold exactly the same entries.
        /// </summary>
        private readonly List<Entry> mEntries = new List<Entry>();
        private readonly Dictionary<string, Entry> mIndex = new Dictionary<string, Entry>();
        /// <summary>
        /// mParent and mObjectKey are assigned only by SetThread and ReStructure. A node built with
        /// new DataClass() stays a root, with LevelNo 1 and an empty path.
        /// </summary>
        private DataClass mParent;
        private string mObjectKey;

        public string Name { get; set; }

        public string ObjectKey => mObjectKey;

        public DataClass Parent => mParent;

        /// <summary>
        /// 階層番号（ルートが1）
        /// </summary>
        public int LevelNo => mParent == null ? 1 : mParent.LevelNo + 1;

        public int Count => mEntries.Count;

        /// <summary>
        /// Counts only entries whose type is the 0 value; threads and references are not counted.
        /// </summary>
        public int DataCount => mEntries.Count(e => e.Type == eDataType.Data);

        /// <summary>
        /// キーの一覧（呼び出し時点の写し）
        /// </summary>
        public List<string> Key => mEntries.Select(e => e.Key).ToList();

        /// <summary>
        /// キーの位置（1から。無い場合は-1）
        /// </summary>
        public int this[string aKey] => mIndex.TryGetValue(aKey ?? "", out Entry entry) ? mEntries.IndexOf(entry) + 1 : -1;

        /// <summary>
        /// Put never stores an empty key, because it numbers the entry instead. A null or "" key
        /// therefore never exists here.
        /// </summary>
        public bool Exists(string aKey) => mIndex.ContainsKey(aKey ?? "");

        public eDataType DataType(string aKey) => mIndex.TryGetValue(aKey ?? "", out Entry entry) ? entry.Type : eDataType.None;

        /// <summary>
        /// Returns "" when the key is missing and when the entry is a thread or a reference, so ""
        /// does not prove the key is absent.
        /// </summary>
        public string DataValue(string aKey) =>
            mIndex.TryGetValue(aKey ?? "", out Entry entry) && entry.Type == eDataType.Data ? (string)entry.Value : "";

        /// <summary>
        /// Returns the stored object for both string-data and reference entries. It returns null
        /// for threads and for missing keys.
        /// </summary>
        public object DataReference(string aKey) =>
            mIndex.TryGetValue(aKey ?? "", out Entry entry) && entry.Type != eDataType.Thread ? entry.Value : null;

        /// <summary>
        /// Unlike the other lookups, this throws rather than returning a default. The message
        /// includes GetPath() to show which node failed.
        /// </summary>
        public DataClass Thread(string aKey)
        {
            if (mIndex.TryGetValue(aKey ?? "", out Entry entry) && entry.Type == eDataType.Thread)
            {
                return (DataClass)entry.Value;
            }
            throw new ArgumentException("スレッドが存在しません。Key:" + aKey + " Path:" + GetPath());
        }

        /// <summary>
        /// The index is 1-based. Out of range gives "", so DataValueOfNumber then returns "" and
        /// ThreadOfNumber throws.
        /// </summary>
        public string DataKeyOfNumber(int aIndex) => 0 < aIndex && aIndex <= mEntries.Count ? mEntries[aIndex - 1].Key : "";

        public string DataValueOfNumber(int aIndex) => DataValue(DataKeyOfNumber(aIndex));

        public DataClass ThreadOfNumber(int aIndex) => Thread(DataKeyOfNumber(aIndex));

        /// <summary>
        /// \区切りのパスでスレッドを返す
        /// </summary>
        public DataClass ThreadOfPath(string aPath)
        {
            // Resolves one key per step, and each step throws if it is not a thread. For example,
            // "a\b" is this.Thread("a").Thread("b"). Empty segments are dropped, so "\a\\b"
            // resolves the same way, and an empty path returns this node.
            DataClass thread = this;
            foreach (string key in SplitPath(aPath))
            {
                thread = thread.Thread(key);
            }
            return thread;
        }

        /// <summary>
        /// \区切りのパスの存在確認
        /// </summary>
        public bool ExistsOfPath(string aPath)
        {
            // Every key before the last must be a thread, but the last key may be of any type. An
            // empty path returns true.
            DataClass thread = this;
            string[] keys = SplitPath(aPath);
            for (int i = 0; i < keys.Length; i++)
            {
                if (!thread.Exists(keys[i]))
                {
                    return false;
                }
                // Only intermediate keys are descended into, so the last key is checked for
                // existence and not for type.
                if (i < keys.Length - 1)
                {
                    if (thread.DataType(keys[i]) != eDataType.Thread)
                    {
                        return false;
                    }
                    thread = thread.Thread(keys[i]);
                }
            }
            return true;
        }

        /// <summary>
        /// ルートからのキーのパス（\区切り。ルートは空文字）
        /// </summary>
        public string GetPath() => mParent == null ? "" : mParent.GetPath() + "\\" + mObjectKey;

        /// <summary>
        /// データの値をすべて区切り文字で連結する
        /// </summary>
        public string GetAllDataValue(string aSeparator) =>
            string.Join(aSeparator, mEntries.Where(e => e.Type == eDataType.Data).Select(e => (string)e.Value));

        /// <summary>
        /// データの追加（キーが空なら連番、同じキーは置き換え）
        /// </summary>
        public void AddData(string aData, string aKey = "") => Put(aKey, eDataType.Data, aData ?? "");

        /// <summary>
        /// An empty key gets the next free number. An existing key of any type is overwritten in
        /// place and keeps its position.
        /// </summary>
        public void AddReference(object aObject, string aKey = "") => Put(aKey, eDataType.Reference, aObject);

        /// <summary>
        /// スレッドの作成（既にあればそれを返す）
        /// </summary>
        public DataClass CreateThread(string aKey = "")
        {
            // A null or "" key never matches, so it always creates a new, numbered thread. An
            // existing non-thread entry under the key is replaced by the new thread at the same
            // position.
            if (mIndex.TryGetValue(aKey ?? "", out Entry entry) && entry.Type == eDataType.Thread)
            {
                return (DataClass)entry.Value;
            }
            DataClass thread = new DataClass();
            SetThread(aKey, thread);
            return thread;
        }

        /// <summary>
        /// スレッドの設定（同じキーは置き換え）
        /// </summary>
        public void SetThread(string aKey, DataClass aThread)
        {
            // Put returns the generated key when aKey is empty. The child's ObjectKey and Name are
            // set from that actual key.
            string key = Put(aKey, eDataType.Thread, aThread);
            aThread.mParent = this;
            aThread.mObjectKey = key;
            aThread.Name = key;
        }

        public void InsertData(int aIndex, string aData, string aKey = "")
        {
            // Put first, so a new entry is appended (or an old one replaced), and MoveTo then
            // places it at the 1-based aIndex, clamped to the list.
            MoveTo(Put(aKey, eDataType.Data, aData ?? ""), aIndex);
        }

        public DataClass InsertThread(int aIndex, string aKey = "")
        {
            // CreateThread may return an existing thread, in which case that thread is moved
            // rather than duplicated.
            DataClass thread = CreateThread(aKey);
            MoveTo(thread.mObjectKey, aIndex);
            return thread;
        }

        /// <summary>
        /// スレッドを指定位置（1から）へ移動する
        /// </summary>
        public DataClass MoveThread(string aKey, int aIndex)
        {
            // The move happens before the type check, so a non-thread key is still moved even
            // though Thread then throws.
            MoveTo(aKey, aIndex);
            return Thread(aKey);
        }

        public void RemoveData(string aKey)
        {
            // Removes the entry from both collections, keeping them consistent.
            if (mIndex.TryGetValue(aKey ?? "", out Entry entry))
            {
                mIndex.Remove(entry.Key);
                mEntries.Remove(entry);
            }
        }

        public void RemoveDataOfNumber(int aIndex) => RemoveData(DataKeyOfNumber(aIndex));

        public void Clear()
        {
            mEntries.Clear();
            mIndex.Clear();
        }

        /// <summary>
        /// 並べ替え（キーまたは値で、自然順・文字列・数値）
        /// </summary>
        public void Sort(eSortOrder aSortOrder = eSortOrder.Ascending, eItemType aItemType = eItemType.Data, eSortType aSortType = eSortType.Natural)
        {
            // A sort by value treats threads and references as "", since only strings pass the
            // as-cast.
            Func<Entry, string> item = e => aItemType == eItemType.Key ? e.Key : e.Value as string ?? "";
            Comparison<string> compare;
            switch (aSortType)
            {
                case eSortType.Numeric:
                    compare = (a, b) => ToNumber(a).CompareTo(ToNumber(b));
                    break;
                case eSortType.String:
                    compare = string.CompareOrdinal;
                    break;
                default:
                    compare = CompareNatural;
                    break;
            }
            // Descending order reverses the comparer's sign instead of reversing the list.
            int sign = aSortOrder == eSortOrder.Descending ? -1 : 1;
            // OrderBy is a stable sort, so equal items keep their previous relative order in both
            // directions. mIndex needs no change because only the order moves.
            List<Entry> sorted = mEntries.OrderBy(item, Comparer<string>.Create((a, b) => sign * compare(a, b))).ToList();
            mEntries.Clear();
            mEntries.AddRange(sorted);
        }

        /// <summary>
        /// 配下のスレッドの親子関係を組み直す
        /// </summary>
        public void ReStructure(InstanceCode aInstanceCode)
        {
            // Walks every descendant thread and resets its parent and key from the entry that
            // holds it. aInstanceCode is passed down unchanged.
            foreach (Entry entry in mEntries.Where(e => e.Type == eDataType.Thread))
            {
                DataClass thread = (DataClass)entry.Value;
                thread.mParent = this;
                thread.mObjectKey = entry.Key;
                thread.ReStructure(aInstanceCode);
            }
        }

        /// <summary>
        /// Invokes the delegate only on this node; children are not visited.
        /// </summary>
        public void Accept(DelegateVisit pDelegateVisit) => pDelegateVisit.Invoke(this);

        /// <summary>
        /// Numbering starts at Count+1 and skips taken keys. With keys "1" and "3", Count is 2, "3"
        /// is taken, so the new key is "4".
        /// </summary>
        private string Put(string aKey, eDataType aType, object aValue)
        {
            string key = aKey ?? "";
            if (key.Length == 0)
            {
                int no = mEntries.Count + 1;
                while (mIndex.ContainsKey(no.ToString()))
                {
                    no++;
                }
                key = no.ToString();
            }
            // A replacement keeps the entry's key and list position. Only a new key is appended at
            // the end.
            if (mIndex.TryGetValue(key, out Entry entry))
            {
                entry.Type = aType;
                entry.Value = aValue;
            }
            else
            {
                entry = new Entry { Key = key, Type = aType, Value = aValue };
                mEntries.Add(entry);
                mIndex.Add(key, entry);
            }
            return key;
        }

        /// <summary>
        /// The entry is removed before the target is computed, so the clamp uses the shortened
        /// list.
        /// </summary>
        private void MoveTo(string aKey, int aIndex)
        {
            if (!mIndex.TryGetValue(aKey ?? "", out Entry entry))
            {
                throw new ArgumentException("キーが存在しません。Key:" + aKey + " Path:" + GetPath());
            }
            mEntries.Remove(entry);
            // With three entries, MoveTo(k, 10) clamps min(9, 2) = 2 and puts the entry last. An
            // aIndex of 0 or below puts it first.
            mEntries.Insert(Math.Max(0, Math.Min(aIndex - 1, mEntries.Count)), entry);
        }

        private static string[] SplitPath(string aPath) =>
            (aPath ?? "").Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);

        /// <summary>
        /// Parses with the invariant culture. Unparsable text counts as 0, so "abc" sorts equal to
        /// "0".
        /// </summary>
        private static double ToNumber(string aValue) =>
            double.TryParse(aValue, NumberStyles.Float, CultureInfo.InvariantCulture, out double value) ? value : 0;

        /// <summary>
        /// 数字の並びを数値として比べる自然順の比較
        /// </summary>
        private static int CompareNatural(string a, string b)
        {
            // Compares digit runs numerically and other characters one at a time, ignoring case.
            // For "a2" and "a10", the 'a' characters match, then "2" is shorter than "10", so "a2"
            // comes first.
            int i = 0, j = 0;
            while (i < a.Length && j < b.Length)
            {
                if (char.IsDigit(a[i]) && char.IsDigit(b[j]))
                {
                    int si = i, sj = j;
                    while (i < a.Length && char.IsDigit(a[i])) i++;
                    while (j < b.Length && char.IsDigit(b[j])) j++;
                    // Stripping leading zeros makes "007" equal "7". A longer run without leading
                    // zeros is the larger number, and runs of equal length compare ordinally.
                    string na = a.Substring(si, i - si).TrimStart('0'), nb = b.Substring(sj, j - sj).TrimStart('0');
                    int result = na.Length != nb.Length ? na.Length.CompareTo(nb.Length) : string.CompareOrdinal(na, nb);
                    if (result != 0) return result;
                }
                else
                {
                    int result = string.Compare(a[i].ToString(), b[j].ToString(), StringComparison.OrdinalIgnoreCase);
                    if (result != 0) return result;
                    i++;
                    j++;
                }
            }
            // When one string is a prefix of the other, the string with more left over sorts
            // later, so "ab" comes before "abc".
            return (a.Length - i).CompareTo(b.Length - j);
        }
    }
}
