/*
 * Static helpers. ParseArgs turns argument lists into a dictionary of switch name to values. Other
 * helpers convert that dictionary to a quoted argument string or to tab/newline text and back, and
 * split a command line into program and parameters. There are Python-style integer ranges, a
 * polling Retry with a timeout and an optional cancel check, and a helper that runs a function
 * under a lock.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

namespace Library
{
    /// <summary>
    /// 標準クラス
    /// </summary>
    public static class Standard
    {
        #region コマンドライン引数操作

        /// <summary>コマンドラインの引数を連想配列にパラメータとして格納する<br/>
        /// キーはスイッチ名（小文字、スイッチなしは空文字列）、値はその値の一覧</summary>
        public static Dictionary<string, List<string>> ParseArgs(IEnumerable<string> args, Dictionary<string, int> switchSpecifications, List<string> excludedSwitches, bool detectInvalidSwitchesForVarargs)
        {
            // Parser state: currentName receives the values, and currentCount is how many values
            // the current switch still takes. int.MaxValue marks a switch that takes every
            // following value.
            const string EMPTY_SWITCH_NAME = "";
            const string stringQuote = "'";

            string currentName = EMPTY_SWITCH_NAME;
            int currentCount = 0;
            var invalidSwitchNames = new Dictionary<string, bool>();
            var enumCollection = new Dictionary<string, List<string>> { { EMPTY_SWITCH_NAME, new List<string>() } };

            foreach (string element in args)
            {
                // A fixed-count switch takes the next elements as they are, even ones starting
                // with "-". With the spec {"o":1}, "-o -x" gives o = ["-x"].
                if (0 < currentCount && currentCount < int.MaxValue)
                {
                    // 固定個数のスイッチは直後の値をそのまま格納する
                    enumCollection[currentName].Add(element);
                    currentCount -= 1;
                    if (currentCount <= 0) currentName = EMPTY_SWITCH_NAME;
                }
                else
                {
                    bool isSwitch = element.StartsWith("-");
                    if (isSwitch)
                    {
                        // Switch names are stored lowercased and without the leading dash.
                        string switchName = element.Substring(1).ToLower();
                        if (switchSpecifications.ContainsKey(switchName))
                        {
                            currentName = switchName;
                            currentCount = switchSpecifications[currentName];
                        }
                        else
                        {
                            // 無効なスイッチ
                            isSwitch = false;
                            // The unknown element is then kept as a value. With the spec {"f":
                            // int.MaxValue} and detection off, "-f a -z" gives f = ["a", "-z"] and
                            // records nothing. Outside a variadic switch, "-z" is both recorded
                            // and added to the current list.
                            if (detectInvalidSwitchesForVarargs || currentCount < int.MaxValue)
                            {
                                invalidSwitchNames[switchName] = true;
                            }
                        }
                    }
                    // Creates the list even for a switch that takes no values, so "-v" with count
                    // 0 still appears as a key with an empty list. A repeated switch appends to
                    // the same list.
                    if (!enumCollection.ContainsKey(currentName))
                    {
                        enumCollection[currentName] = new List<string>();
                    }
                    if (isSwitch)
                    {
                        // A count-0 switch ends at once, so the following values go to the ""
                        // list.
                        if (currentCount == 0) currentName = EMPTY_SWITCH_NAME;
                    }
                    else
                    {
                        string str = element;
                        // 可変長のスイッチの値は両端の ' を除く
                        if (switchSpecifications.ContainsKey(currentName) && switchSpecifications[currentName] == int.MaxValue)
                        {
                            // Only the values of variadic switches lose enclosing single quotes:
                            // "'a b'" becomes "a b". The length check leaves a lone "'" untouched.
                            if (1 < str.Length && str.StartsWith(stringQuote) && str.EndsWith(stringQuote)) str = str.Substring(1, str.Length - 2);
                        }
                        enumCollection[currentName].Add(str);
                    }
                }
            }

            // The positional list is dropped only when empty, so callers see the "" key only if
            // positional values exist.
            if (enumCollection.ContainsKey(EMPTY_SWITCH_NAME) && enumCollection[EMPTY_SWITCH_NAME].Count == 0)
            {
                enumCollection.Remove(EMPTY_SWITCH_NAME);
            }

            // excludedSwitches acts as an output list: it is cleared and then filled with the
            // unknown switch names.
            if (excludedSwitches != null)
            {
                excludedSwitches.Clear();
                excludedSwitches.AddRange(invalidSwitchNames.Keys);
            }

            return enumCollection;
        }

        /// <summary>
        /// コマンド文字列を実行ファイル名とパラメータ文字列に分割する（配列の個数は 2 個以下）
        /// </summary>
        public static string[] SplitExecuteFileNameAndParametersInCommandString(string command)
        {
            // Scans only the first word. A quoted word runs to the closing quote, and an unquoted
            // one to the first space. '"a b.exe" -y' gives ["a b.exe", "-y"], and 'ab"c d" e'
            // gives ["abc d", "e"].
            var cmdWord = new StringBuilder();
            int positionAmongParameters = 0;
            bool isInString = false;
            command = command.Trim();
            foreach (int i in Range(command.Length))
            {
                // The end of the first word is recorded inside an iteration, and the loop stops at
                // the start of the next one.
                if (0 < positionAmongParameters) break;

                char elm = command[i];
                if (isInString)
                {
                    if (elm == '"')
                        positionAmongParameters = i + 1;
                    else
                        cmdWord.Append(elm);
                }
                else
                {
                    if (elm == ' ')
                    {
                        positionAmongParameters = i + 1;
                        continue;
                    }
                    else if (elm == '"')
                    {
                        isInString = true;
                        continue;
                    }
                    cmdWord.Append(elm);
                }
            }

            var result = new List<string>();
            string exeFileName = cmdWord.ToString();
            // An empty first word gives an empty array even when text follows it, as with '"" x'.
            if (0 < exeFileName.Length)
            {
                result.Add(exeFileName);
                if (0 < positionAmongParameters)
                {
                    string cmdParameter = command.Substring(positionAmongParameters).Trim();
                    if (0 < cmdParameter.Length) result.Add(cmdParameter);
                }
            }
            return result.ToArray();
        }

        /// <summary>コマンドラインの引数を表す連想配列をコマンドライン引数文字列に変換する<br/>
        /// 値はダブルクォートで囲み、値の中のダブルクォートと末尾の ‘\’ はエスケープします。</summary>
        public static string ConvertParameterToArgumentsString(Dictionary<string, List<string>> param, bool oneByOne = false)
        {
            // Inner quotes are doubled, and trailing backslashes are doubled so they cannot escape
            // the closing quote. For example, a"b\ becomes "a""b\\".
            var replaceRegex = new Regex(@"\\+$");
            Func<string, string> stringValue = elem_ =>
                "\"" + replaceRegex.Replace(elem_.Replace("\"", "\"\""), m => m.Value + m.Value) + "\"";

            var lst = new List<string>();
            foreach (var p in param)
            {
                // Each key is written with a leading dash, so the "" key comes out as a lone "-".
                var sset = new List<string> { $"-{p.Key}" };
                if (0 < p.Value.Count)
                {
                    // In oneByOne mode the switch is repeated before every value, as in -f "a" -f
                    // "b". Otherwise all values follow a single switch.
                    if (oneByOne)
                        sset.Add(string.Join($" -{p.Key} ", p.Value.Select(stringValue)));
                    else
                        sset.AddRange(p.Value.Select(stringValue));
                }
                lst.Add(string.Join(" ", sset));
            }
            return string.Join(" ", lst);
        }

        /// <summary>ConvertParameterToSimpleArgumetsFormat の逆変換</summary>
        public static Dictionary<string, List<string>> ConvertSimpleArgumetsFormatToParameter(string simpleArgumets)
        {
            var result = new Dictionary<string, List<string>>();
            // Each line is a key followed by tab-separated values. An empty input still yields one
            // "" key with an empty list, and a repeated key keeps the last line.
            foreach (string line in simpleArgumets.Trim().Split('\n'))
            {
                string[] elms = line.Split('\t');
                // Escaped backslashes are first parked as NUL, so "\\n" reads back as a backslash
                // followed by n rather than as a newline.
                result[elms[0]] = elms.Skip(1).Select(elem_ =>
                    elem_.Replace(@"\\", "\0").Replace(@"\n", "\n").Replace(@"\r", "\r").Replace(@"\t", "\t").Replace("\0", @"\")).ToList();
            }
            return result;
        }

        /// <summary>コマンドラインの引数を表す連想配列を文字列に変換する<br/>
        /// 行間が改行文字、列間がタブ文字で、値の中の ‘\’ や改行文字などはエスケープする</summary>
        public static string ConvertParameterToSimpleArgumetsFormat(Dictionary<string, List<string>> param)
        {
            var lst = new List<string>();
            foreach (var p in param)
            {
                var sset = new List<string> { p.Key };
                // Backslashes are escaped first so that the backslashes added for tab, CR and LF
                // are not doubled again.
                sset.AddRange(p.Value.Select(elem_ => elem_.Replace(@"\", @"\\").Replace("\t", @"\t").Replace("\r", @"\r").Replace("\n", @"\n")));
                lst.Add(string.Join("\t", sset));
            }
            return string.Join("\n", lst);
        }

        #endregion

        #region 数列操作

        /// <summary>Python の range と等価の数列（後置排他）</summary>
        public static IEnumerable<int> Range(int stop) => Range(0, stop);

        /// <summary>
        /// The direction follows the bounds: Range(0, 3) yields 0, 1, 2, and Range(3, 0) yields 3,
        /// 2, 1.
        /// </summary>
        public static IEnumerable<int> Range(int start, int stop) => Range(start, stop, start < stop ? 1 : -1);

        public static IEnumerable<int> Range(int start, int stop, int step)
        {
            // This is an iterator, so the step-0 exception is raised on the first enumeration
            // rather than at the call.
            if (step == 0) throw new Exception("step は 0 以外の整数を指定してください。");
            // A step that points away from stop, or equal bounds, yields nothing.
            if (start == stop || start < stop && step < 0 || stop < start && 0 < step) yield break;

            for (int counter = start; 0 < step ? counter < stop : stop < counter; counter += step)
            {
                yield return counter;
            }
        }

        /// <summary>Python の range と等価の数列を逆順に提供する（後置排他）</summary>
        public static IEnumerable<int> ReversedRange(int stop) => ReversedRange(0, stop, 0 < stop ? 1 : -1);

        public static IEnumerable<int> ReversedRange(int start, int stop, int step)
        {
            // Finds the last value of the forward range. In ReversedRange(0, 10, 3), 10 % 3 = 1,
            // so this becomes Range(9, -1, -3) and yields 9, 6, 3, 0.
            int unitSteps = (stop - start) % step;
            // When the span divides evenly, the last value is one full step before stop. For (0,
            // 9, 3) that gives 6, 3, 0.
            if (unitSteps == 0) unitSteps = step;
            return Range(stop - unitSteps, start - (0 < step ? 1 : -1), step * -1);
        }

        /// <summary>列挙のインデックスと値を提供する</summary>
        public static IEnumerable<(int Index, T Value)> Enumerate<T>(IEnumerable<T> elements, int start = 0)
        {
            // The counter starts at start and increases by one per element, whatever the source
            // sequence.
            int index = start;
            foreach (T elm in elements)
            {
                yield return (index, elm);
                index += 1;
            }
        }

        #endregion

        #region Retry

        /// <summary>リトライする間隔（ミリ秒）</summary>
        private const int RETRY_WAIT_TIME = 200;

        /// <summary>リトライする最大時間（初回実行は除く）</summary>
        private const int RETRY_MAX_TIMEOUT = 3000;

        /// <summary>指定されたメソッドが成功するまで既定時間（3 秒、200 ミリ秒間隔）実行する</summary>
        public static bool Retry(Func<bool> targetMethod) => Retry(targetMethod, null, RETRY_MAX_TIMEOUT, RETRY_WAIT_TIME);

        /// <summary>指定されたメソッドが成功するまで指定された時間実行する（負数の場合は無制限）</summary>
        public static bool Retry(Func<bool> targetMethod, int retryTimeoutMilliSeconds, int retryWaitTimeMilliSeconds = 0) =>
            Retry(targetMethod, null, retryTimeoutMilliSeconds, retryWaitTimeMilliSeconds);

        /// <summary>成功する又は中断する、若しくは指定時間実行するまでメソッドを実行する</summary>
        public static bool Retry(Func<bool> targetMethod, Func<bool> cancelMethod, int retryTimeoutMilliSeconds, int retryWaitTimeMilliSeconds = 0)
        {
            // A null cancel check is replaced by one that never cancels.
            if (cancelMethod == null) cancelMethod = () => false;

            bool result = false;
            bool shortCircuits = false;

            int timeoutMilliSeconds = retryTimeoutMilliSeconds;
            // A wait of zero or less falls back to 200 ms.
            if (retryWaitTimeMilliSeconds <= 0) retryWaitTimeMilliSeconds = RETRY_WAIT_TIME;
            // Timeout minus one wait is the last moment a retry may still start. With the
            // defaults, tries begin while elapsed < 2800 ms, each after a 200 ms pause.
            timeoutMilliSeconds -= retryWaitTimeMilliSeconds;
            if (timeoutMilliSeconds < 0) timeoutMilliSeconds = 0;

            int tryCount = 0;
            var sw = Stopwatch.StartNew();

            // 終了条件: 成功、中断、若しくはタイムアウト（cancelMethod は成功判定の後に実行する）
            while (tryCount == 0 || retryTimeoutMilliSeconds < 0 || sw.ElapsedMilliseconds < timeoutMilliSeconds)
            {
                if (0 < tryCount) Task.Delay(retryWaitTimeMilliSeconds).Wait();
                result = targetMethod.Invoke();
                if (result) break;
                shortCircuits = cancelMethod.Invoke();
                if (shortCircuits) break;
                // tryCount only marks that the first try has passed. It stays at 1, so it cannot
                // overflow.
                if (tryCount < 1) tryCount += 1;
            }

            // Only on timeout with a positive limit, it sleeps out the rest so the call lasts
            // about the full timeout. If 2850 ms have elapsed of 3000, it waits 149 ms.
            if (!(result || shortCircuits) && 0 < retryTimeoutMilliSeconds)
            {
                int timeoutRest = (int)(retryTimeoutMilliSeconds - sw.ElapsedMilliseconds) - 1;
                if (0 < timeoutRest) Task.Delay(timeoutRest).Wait();
            }
            sw.Stop();

            // Returns false on both cancel and timeout, so callers cannot tell those two outcomes
            // apart.
            return result;
        }

        #endregion

        #region lock 操作

        /// <summary>指定オブジェクトを Lock し、メソッドを実行し戻り値を返す</summary>
        public static T LockExecute<T>(object lockObject, Func<T> action)
        {
            // The lock is held only while action runs, and it is released if action throws. A null
            // lockObject throws ArgumentNullException.
            lock (lockObject)
            {
                return action.Invoke();
            }
        }

        #endregion
    }
}
