/*
 * Maps http, https and file URLs to file paths under a local save directory and rewrites links
 * inside saved HTML or CSS so that they point at those local copies. ChgLocalUrl is the main path.
 * It calls RelFilQue, which uses HttpToLocal and QueryToLocal to build the target path and refuses
 * any path outside the save directory. It then counts how many "../" steps lead back to that
 * directory, decodes the bytes by their detected encoding and applies the chgList and topDir
 * replacements through ReplaceUrl and IndexOfUrl. Finally it re-encodes the text, writing it back
 * only when the bytes were loaded from disk and the text changed.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;
using System.Text;
using System.Web;
using System.IO;

namespace NonUrlCheck
{
    /// <summary>
    /// Has only static methods and no fields, so calls share no state and can run in any order.
    /// </summary>
    public class clsUrlUtil
    {
        // URL(http:// or https:// or file://)からローカルディレクトリ/ファイル名/QUERYを分離する(不適合文字はアンダーバーに変換する)
        // URL:変換対象URL
        // savDir:Save先トップディレクトリ
        // defIdx:デフォルトインデックスファイル名
        // rel_fil:ディレクトリ＋ファイル名
        // rque1:URL中に出現するQUERY_STRING
        // rque2:解析結果を元に編集したQUERY_STRING
        // fpath:Save先ファイル名
        public static void RelFilQue(string url, string savDir, string defIdx, ref string rel_fil, ref string rque1, ref string rque2, ref string fpath)
        {
            // URLで指定された文字列を分解する
            var neta = new Uri(url);

            // サーバー名を削除
            rel_fil = HttpToLocal(url);
            // Decoding runs after the scheme is stripped, so an escape such as "%20" becomes a
            // space in the local path.
            rel_fil = HttpUtility.UrlDecode(rel_fil);

            // 最後に "/"があったらデフォルトインデックスを付加
            if (rel_fil.Substring(checked(rel_fil.Length - 1)) == "/")
            { rel_fil += defIdx; }

            // クエリー文字列をローカル版に変換
            // (以下は同じクエリー文字列を持つURLを元に個別の編集を行うため)
            rque1 = neta.Query;
            // neta.Query keeps its leading "?" and its escapes, while rel_fil is decoded, so the
            // decoded query is what the replacement below finds and swaps for its file-safe form.
            rque2 = QueryToLocal(rque1);
            if (rque1 != rque2)
            { rel_fil = rel_fil.Replace(HttpUtility.UrlDecode(rque1), rque2); }

            // Example: savDir "C:\save" and rel_fil "host/a/b.html" give "C:\save\host\a\b.html"
            // after the two replacements below.
            fpath = savDir + "\\" + rel_fil;
            fpath = fpath.Replace("/", @"\");
            fpath = fpath.Replace(@"\\", @"\");

            // Save先がトップディレクトリの外に出ないことを確認する
            var baseDir = Path.GetFullPath(savDir + "\\");
            // GetFullPath resolves ".." segments, so "host/../../x" ends up outside baseDir and
            // throws. Because baseDir ends with a separator, a sibling such as "C:\save2" does not
            // pass the prefix test for "C:\save".
            var fullPath = Path.GetFullPath(fpath);
            if (!fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase))
            { throw new ArgumentException("The URL maps to a location outside the save directory.", "url"); }
        }

        // 参照先URLによって参照元URLを修正する
        // url:参照元URL(URLリストの各項目)
        // topDir:トップディレクトリのURL
        // savDir:保存先トップディレクトリ
        // dat:URLで指定されたHTMLまたはCSS
        // ctp:Content_Type
        // chgList:修正指示(出発,目的,URL)
        public static byte[] ChgLocalUrl(string url, string topDir, string savDir, string defIdx, byte[] dat, string ctp, Microsoft.VisualBasic.Collection chgList)
        {
            // rt starts as the input, so content that is unchanged or has an unrecognized encoding
            // comes back as given. When dat is null and no file exists, null is returned.
            byte[] rt = dat;
            // This must be the full path, without a trailing separator, before RelFilQue and the
            // climb below, or the exact comparison against DirectoryInfo.FullName would never match.
            savDir = Path.GetFullPath(Path.Combine(savDir, "."));

            string fpath, rel_fil, r_que1, r_que2;

            // The ref outputs need definite assignment before the call; RelFilQue overwrites all
            // of them.
            r_que1 = "";
            r_que2 = "";
            rel_fil = "";

            fpath = "";
            RelFilQue(url, savDir, defIdx, ref rel_fil, ref r_que1, ref r_que2, ref fpath);

            // Work happens only if bytes were passed in or a saved copy already exists at the
            // mapped path.
            if (dat != null | File.Exists(fpath))
            {

                // リンクさきのrel_filとsavDirを比べ、リンク元の場所をlpathに書く
                var lpath = "";
                var fi = new DirectoryInfo(Path.GetDirectoryName(fpath));
                // Stops when the directory string equals savDir exactly. RelFilQue has already
                // thrown if fpath lies outside savDir.
                while (savDir != fi.FullName)
                {
                    // One step per level between the file's folder and savDir. Example:
                    // savDir\host\a\b.html gives "../../".
                    lpath += "../";
                    fi = fi.Parent;
                }
                // リンクさきにLINKするファイルが存在しないときは取ってくる
                var wflg = false;
                // With no bytes given, the saved file is read. wflg marks that any change must be
                // written back to it.
                if (dat == null)
                {
                    dat = ReadBinary_A(fpath);
                    rt = dat;
                    wflg = true;
                }
                // 参照元のhtmlを修正する
                // 元のコードを判定して文字列化(全角半角、大文字小文字は区別しない)
                string rel;
                var src = "";
                // Only the six results tested below produce text. Any other result leaves src
                // empty, so nothing is rewritten.
                var cod = modJUDG.JudgeCode(ref dat, true);
                var cset = "";
                if (cod == "SJIS")
                { src = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(dat); }
                else if (cod == "JIS")
                { src = System.Text.Encoding.GetEncoding("ISO-2022-JP").GetString(dat); }
                else if (cod == "EUC")
                {
                    src = System.Text.Encoding.GetEncoding("EUC-JP").GetString(dat);
                    cset = GetCharSet(src);
                    // charsetが指定されていなかったら何もしない charsetが"EUC-JP"だったら何もしない デフォルトと違っていたら"EUC-JP"に変更
                    if (cset != "" && cset.ToUpper() != "EUC-JP")
                    {
                        try
                        {
                            src = System.Text.Encoding.GetEncoding(cset).GetString(dat);
                        }
                        catch (Exception)
                        {
                            // A charset the runtime cannot resolve is cleared, so re-encoding
                            // later falls back to EUC-JP, the same encoding used for decoding.
                            cset = "";
                        }
                    }
                }
                else if (cod == "UNICODE")
                { src = System.Text.Encoding.GetEncoding("UNICODE").GetString(dat); }
                else if (cod == "UTF7")
                { src = System.Text.Encoding.GetEncoding("UTF-7").GetString(dat); }
                else if (cod == "UTF8")
                { src = System.Text.Encoding.GetEncoding("UTF-8").GetString(dat); }
                string htm_org = src;

                if (htm_org != "")
                {
                    if (chgList != null)
                    {
                        // chg_lst()をひとつづつ取り出す（ローカル先を相対パスに変換）
                        string flg, org, nxt;
                        // The VB Collection is 1-based, hence indices 1 to Count.
                        for (int i = 1; i <= chgList.Count; i++)
                        {
                            // Each entry is indexed late-bound at 0, 1 and 2 to get the flag, the
                            // text to find and its replacement.
                            flg = Conversions.ToString(NewLateBinding.LateIndexGet(chgList[i], new object[] { 0 }, null));
                            org = Conversions.ToString(NewLateBinding.LateIndexGet(chgList[i], new object[] { 1 }, null));
                            nxt = Conversions.ToString(NewLateBinding.LateIndexGet(chgList[i], new object[] { 2 }, null));


                            // The content type is tested by case-sensitive substring, html before
                            // css. Any other type gets no replacement at all.
                            if (ctp.IndexOf("html") >= 0)
                            {
                                // Flag "1" inserts nxt as is and also accepts "/" before the
                                // match. Otherwise nxt is prefixed with lpath, making it relative
                                // to this file's folder.
                                if (flg == "1")
                                {
                                    // html変換（url除く）------------------------------------------------------------------------
                                    htm_org = ReplaceUrl(htm_org, org, nxt, new[] { "=\"", "='", "=", "/" }, new[] { "\"", "'", ">", " " });
                                }
                                else
                                {
                                    // html変換（urlのみ）------------------------------------------------------------------------
                                    htm_org = ReplaceUrl(htm_org, org, lpath + nxt, new[] { "=\"", "='", "=" }, new[] { "\"", "'", ">", " " });
                                }
                            }
                            else if (ctp.IndexOf("css") >= 0)
                            {
                                if (flg == "1")
                                {
                                    // css変換（url除く）------------------------------------------------------------------------
                                    htm_org = ReplaceUrl(htm_org, org, nxt, new[] { "(\"", "('", "(", "/" }, new[] { "\")", "')", ")" });
                                }
                                else
                                {
                                    // css変換（urlのみ）------------------------------------------------------------------------
                                    htm_org = ReplaceUrl(htm_org, org, lpath + nxt, new[] { "(\"", "('", "(" }, new[] { "\")", "')", ")" });
                                }
                            }
                        }
                    }

                    // Top置換えて
                    rel = HttpToLocal(topDir);
                    if (ctp.IndexOf("html") >= 0)
                    {
                        // html変換---------------------------------------------------------------------------------
                        htm_org = ReplaceUrl(htm_org, topDir, lpath + rel, new[] { "=\"", "='", "=" }, new[] { "" });
                    }
                    else if (ctp.IndexOf("css") >= 0)
                    {
                        // css変換----------------------------------------------------------------------------------
                        htm_org = ReplaceUrl(htm_org, topDir, lpath + rel, new[] { "(\"", "('", "(" }, new[] { "" });
                    }

                    // Re-encoding happens only when the text changed, using the same encoding it
                    // was decoded with.
                    if (htm_org != src)
                    {
                        if (cod == "SJIS")
                        { rt = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(htm_org); }
                        else if (cod == "JIS")
                        { rt = System.Text.Encoding.GetEncoding("ISO-2022-JP").GetBytes(htm_org); }
                        else if (cod == "EUC")
                        {
                            // charsetが指定されていなかったらなにもしない charsetが"EUC-JP"だったら何もしない デフォルトと違っていたら変更する
                            if (cset != "" && cset.ToUpper() != "EUC-JP")
                            {
                                try
                                {
                                    rt = System.Text.Encoding.GetEncoding(cset).GetBytes(htm_org);
                                }
                                catch (Exception)
                                {
                                }
                            }
                            else
                            { rt = System.Text.Encoding.GetEncoding("EUC-JP").GetBytes(htm_org); }
                        }
                        else if (cod == "UNICODE")
                        { rt = System.Text.Encoding.GetEncoding("UNICODE").GetBytes(htm_org); }
                        else if (cod == "UTF7")
                        { rt = System.Text.Encoding.GetEncoding("UTF-7").GetBytes(htm_org); }
                        else if (cod == "UTF8")
                        { rt = System.Text.Encoding.GetEncoding("UTF-8").GetBytes(htm_org); }
                    }
                }

                // Only content loaded from disk is written back. Bytes passed in by the caller are
                // just returned.
                if (wflg & htm_org != src)
                { WriteBinary_A(fpath, rt); }
            }

            return rt;
        }

        // html中に "charset="があったら文字列を切り出して返す
        static string GetCharSet(string html)
        {
            // ptr starts at -1, so the first Substring keeps the whole text. Afterwards ptr is the
            // previous "<meta" position in the shortened text, so each pass cuts through that
            // tag's "<" and finds the next tag.
            string rt = "";
            var ptr = -1;
            int stp;
            try
            {
                // Lowercasing makes matching case-insensitive, and the returned name is lowercase
                // too.
                html = html.ToLower();
                while (true)
                {

                    html = html.Substring(checked(ptr + 1));
                    stp = html.IndexOf("<meta");
                    if (stp >= 0)
                    { ptr = stp; }
                    else
                    {
                        break;
                    }
                    // A tag without ">" runs to the end of the text.
                    var edp = html.IndexOf(">", stp);
                    if (edp < 0)
                    { edp = html.Length - 1; }
                    if (stp >= 0 & checked(edp - stp + 1) > 0)
                    {
                        rt = html.Substring(stp, checked(edp - stp + 1));
                        stp = rt.IndexOf("content=");
                        if (stp >= 0)
                        {
                            // 8 is the length of both "content=" and "charset=". Only a charset
                            // that follows content= in the same meta tag is found.
                            rt = rt.Substring(checked(stp + 8));
                            stp = rt.IndexOf("charset=");
                            if (stp >= 0)
                            {
                                rt = rt.Substring(checked(stp + 8));
                                // Example: <meta http-equiv="content-type" content="text/html;
                                // charset=Shift_JIS"> gives shift_jis"> and, after trimming,
                                // "shift_jis".
                                rt = rt.Trim('"', '\'', ' ', '/', '<', '>');
                                return rt;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            // Reached when no meta tag qualifies or an exception was swallowed.
            return "";
        }

        // ローカルにsaveする際にQuery_Stringを適切に処理
        public static string QueryToLocal(string url)
        {
            if (url != null && url != "")
            {
                // Example: "?x=1&y=2" becomes "_x=1_y=2".
                url = url.Replace("?", "_");   // 表示文字
                url = url.Replace(":", "_");   // ファイル名不適合
                url = url.Replace("/", "_");   // ファイル名不適合
                url = url.Replace(@"\", "_");  // ファイル名不適合
                url = url.Replace("&", "_");   // ファイル名不適合
                url = url.Replace("<", "_");   // ファイル名不適合
                url = url.Replace(">", "_");   // ファイル名不適合
                url = url.Replace("\"", "_");  // ファイル名不適合
                url = url.Replace("|", "_");   // ファイル名不適合
                // Long queries are cut to 32 characters plus "...", 35 characters at most.
                if (url.Length > 32) url = url.Substring(0, 32) + "...";
            }
            // Null or empty input comes back unchanged.
            return url;
        }
        // ローカルにsaveする際にHTTPを適切に処理
        public static string HttpToLocal(string url)
        {
            if (url != null && url != "")
            {
                // The scheme test ignores case and matches only at position 0. A scheme this
                // method does not list is kept.
                if (url.ToLower().IndexOf("http://") == 0)
                { url = url.Substring("http://".Length); }
                else if (url.ToLower().IndexOf("file://") == 0)
                { url = url.Substring("file://".Length); }
                else if (url.ToLower().IndexOf("https://") == 0)
                { url = url.Substring("https://".Length); }
                while (url.Substring(0, 1) == "/" | url.Substring(0, 1) == @"\")
                {
                    url = url.Substring(1);
                }
                if (url.Substring(1, 1) == ":")
                { url = url.Substring(2); }
                while (url.Substring(0, 1) == "/" | url.Substring(0, 1) == @"\")
                {
                    url = url.Substring(1);
                }
            }
            return url;
        }
        // 右側を見て単語を分解し置換して返す
        public static string ReplaceUrl(string htm_org, string src, string dst, string[] sep1, string[] sep2)
        {

            // Edits are made in place on this builder, so positions found later refer to the text
            // as already edited.
            var strReplaceUrl = new StringBuilder(htm_org);  // =htm_org
            var srcBuf = new StringBuilder(src);    // =src

            int len;

            var stp = 0;
            int matchLen = 0;
            // matchLen is the number of raw characters matched. It can exceed src.Length when the
            // text holds HTML entities.
            var ptr = IndexOfUrl(strReplaceUrl, srcBuf, stp, ref matchLen);
            while (ptr >= 0)
            {
                stp = checked(ptr + matchLen);
                var rs = false;
                // The match counts only if the last len characters before it, or before it with
                // trailing blanks removed, equal one of the left separators.
                for (var i = 0; i < sep1.Length; i++)
                {
                    len = sep1[i].Length;
                    var ret1 = strReplaceUrl.ToString(0, ptr);
                    var ret2 = ret1.TrimEnd(new char[] { });
                    if (ret1.Length >= len) { ret1 = ret1.Substring(checked(ret1.Length - len), len); }
                    if (ret2.Length >= len) { ret2 = ret2.Substring(checked(ret2.Length - len), len); }
                    if (ret1 == sep1[i] | ret2 == sep1[i])
                    {
                        rs = true;
                        break;
                    }
                }
                if (rs)
                {
                    // An empty sep2 array skips the right-side test, so the left test alone
                    // decides. Otherwise one right separator must follow.
                    if (sep2.Length > 0)
                    { rs = false; }
                    for (var i = 0; i < sep2.Length; i++)
                    {
                        len = sep2[i].Length;
                        // TrimStart with no characters trims whitespace, so a separator after
                        // blanks also counts. The left side is checked the same way.
                        var ret1 = strReplaceUrl.ToString(ptr + matchLen, strReplaceUrl.Length - (ptr + matchLen));
                        var ret2 = ret1.TrimStart(new char[] { });
                        if (ret1.Length >= len) { ret1 = ret1.Substring(0, len); }
                        if (ret2.Length >= len) { ret2 = ret2.Substring(0, len); }
                        if (ret1 == sep2[i] | ret2 == sep2[i])
                        {
                            rs = true;
                            break;
                        }
                    }
                }
                if (rs)
                {
                    // Removing matchLen raw characters also takes out whole entities that were
                    // matched as single characters.
                    strReplaceUrl.Remove(ptr, matchLen);
                    strReplaceUrl.Insert(ptr, dst);
                    // The search resumes after dst, so a dst that itself contains src is not
                    // replaced again. Without a replacement, the search resumes after the match.
                    stp = checked(ptr + dst.Length);
                }

                ptr = IndexOfUrl(strReplaceUrl, srcBuf, stp, ref matchLen);
            }

            return strReplaceUrl.ToString();



        }
        // 指定された文字列を検索(ヒットできるものは引いて返す)
        public static int IndexOfUrl(StringBuilder html_org, StringBuilder src, int stp, ref int matchLen)
        {
            // The scan starts at stp, so text before the previous match or replacement is not
            // searched again.
            var rtn = stp;


            for (var i = rtn; i <= checked(html_org.Length - 1); i++)
            {
                // Stops once fewer raw characters remain than src has.
                if (checked(html_org.Length - i) < src.Length)
                { break; }
                var ptr = i;
                var isFound = false;
                char chr;

                for (var j = 0; j <= checked(src.Length - 1); j++)
                {
                    if (ptr < html_org.Length)
                    {
                        chr = html_org[ptr];
                        // An entity whose ";" lies within 10 characters counts as its single
                        // decoded character. For "&amp;" the pointer moves 4 and then 1 more, so
                        // matchLen covers all 5 characters and the caller removes the whole entity.
                        if (chr == '&')
                        {
                            var hikaku = 10;
                            if (hikaku > checked(html_org.Length - ptr))
                            { hikaku = checked(html_org.Length - ptr); }
                            var tm = html_org.ToString(ptr, hikaku);
                            var x = tm.IndexOf(";");
                            if (x >= 0)
                            {
                                ptr = checked(ptr + x);
                                chr = HttpUtility.HtmlDecode(tm)[0];
                            }
                        }
                        if (chr == src[j])
                        {
                            ptr = checked(ptr + 1);
                            isFound = true;
                        }
                        else
                        {
                            isFound = false;
                            break;
                        }
                    }
                    else
                        break;
                }
                // Returns the raw start index and sets matchLen to the raw characters consumed,
                // entities included.
                if (isFound)
                { matchLen = checked(ptr - i); return i; }
            }
            // Also returned for an empty src, since the inner loop never sets isFound.
            return -1;
        }

        // バイナリファイルをbyte配列に読み込む
        static public byte[] ReadBinary_A(string fpath)
        {
            Stream sr = null;
            BinaryReader br = null;
            var dat = new byte[0];
            try
            {
                // ファイルを開く
                sr = new FileStream(fpath, FileMode.Open, FileAccess.Read);
                br = new BinaryReader(sr);
                // The checked cast throws OverflowException for files of more than int.MaxValue
                // bytes. An empty file yields a zero-length array.
                dat = new byte[checked((int)sr.Length)];
                br.Read(dat, 0, dat.Length);
            }
            finally
            {
                // Reader and stream are closed even when opening or reading throws. The exception,
                // such as a missing file under FileMode.Open, still reaches the caller.
                if (br != null) br.Close();
                if (sr != null) sr.Close();
            }
            return dat;
        }

        // バイナリファイルをsave
        static public void WriteBinary_A(string fpath, byte[] dt)
        {
            Stream sr = null;
            BinaryWriter br = null;

            try
            {
                // ファイルを開く
                sr = new FileStream(fpath, FileMode.Create, FileAccess.Write);     // FileMode.Create:常に新規作成(既存ファイルは上書き)
                br = new BinaryWriter(sr);
                // Writes the raw bytes with no length prefix, so the file holds exactly dt.
                br.Write(dt);
            }
            finally
            {
                // Closed in finally, so the handle is released even if the write fails.
                if (br != null) br.Close();
                if (sr != null) sr.Close();
            }
        }
    }
}
