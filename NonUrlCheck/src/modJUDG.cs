/*
 * Guesses the text encoding of a byte array by running checks in a fixed order and returning at
 * the first match: UTF-16LE, then control bytes that mark binary data (when asked), then UTF-8 and
 * UTF-7 signatures, then 7-bit data with or without JIS escapes. Only data holding bytes of 0x80
 * or more reaches the last step, where two helpers score how well those bytes fit UTF-8, EUC and
 * SJIS.
 */
using System;

namespace NonUrlCheck
{
    /// <summary>
    /// Tells the text code of a byte array by the names that ChgLocalUrl and the program's
    /// readers handle: BIN, UNICODE, UTF7, JIS, UTF8, EUC or SJIS.
    /// </summary>
    public static class modJUDG
    {
        // 文字コードを判定する(binChk:バイナリ判定を行う)
        public static string JudgeCode(ref byte[] dat, bool binChk)
        {
            // Empty or null input gets the same answer as plain ASCII text.
            if (dat == null || dat.Length == 0)
            { return "SJIS"; }

            // UTF-16LE: BOM、または奇数位置だけに0x00が立つ
            if (dat.Length >= 2 && dat[0] == 0xFF && dat[1] == 0xFE)
            { return "UNICODE"; }
            // Counts zero bytes by position. For 3C 00 70 00 3E 00, oddZero is 3 and evenZero is
            // 0, and 3*2 > 6/2, so the result is UNICODE.
            int oddZero = 0, evenZero = 0;
            for (int i = 0; i < dat.Length; i++)
            {
                if (dat[i] == 0)
                {
                    if (i % 2 == 1) { oddZero++; } else { evenZero++; }
                }
            }
            if (evenZero == 0 && oddZero * 2 > dat.Length / 2)
            { return "UNICODE"; }

            // テキストには現れない制御コード(ESCと改行類は除く)
            if (binChk)
            {
                // This comes after the UTF-16 test because UTF-16 text holds 0x00 bytes that this
                // scan would flag. For 47 49 46 00 01 02 the single odd-index zero fails the
                // UTF-16 test (2 is not above 3), so 0x00 gives BIN here.
                foreach (byte b in dat)
                {
                    if (b <= 0x08 || (b >= 0x0E && b <= 0x1A) || (b >= 0x1C && b <= 0x1F))
                    { return "BIN"; }
                }
            }

            if (dat.Length >= 3 && dat[0] == 0xEF && dat[1] == 0xBB && dat[2] == 0xBF)
            { return "UTF8"; }
            if (dat.Length >= 4 && dat[0] == '+' && dat[1] == '/' && dat[2] == 'v'
                && (dat[3] == '8' || dat[3] == '9' || dat[3] == '+' || dat[3] == '/'))
            { return "UTF7"; }

            // 7bitのみ: エスケープシーケンスがあればJIS、なければSJISとして扱う
            bool high = false, esc = false;
            // The loop stops at the first byte of 0x80 or more, so esc only matters for data that
            // is all 7-bit.
            for (int i = 0; i < dat.Length; i++)
            {
                if (dat[i] >= 0x80) { high = true; break; }
                if (dat[i] == 0x1B && i + 2 < dat.Length
                    && ((dat[i + 1] == '$' && (dat[i + 2] == 'B' || dat[i + 2] == '@' || dat[i + 2] == '('))
                        || (dat[i + 1] == '(' && (dat[i + 2] == 'B' || dat[i + 2] == 'J' || dat[i + 2] == 'I'))))
                { esc = true; }
            }
            if (!high)
            { return esc ? "JIS" : "SJIS"; }

            // 0x80以上のバイトが各規則にどれだけ合うか(多バイト文字のバイトは2点、半角カナは1点)
            int utf8 = ScoreMultiByte(dat, b => b >= 0xC2 && b <= 0xDF ? 2 : b >= 0xE0 && b <= 0xEF ? 3 : b >= 0xF0 && b <= 0xF4 ? 4 : 0, 0x80, 0xBF);
            // EUC: SS2は半角カナ、SS3は補助漢字(3バイト)
            int euc = ScoreMultiByte(dat, b => b == 0x8E ? 2 : b == 0x8F ? 3 : b >= 0xA1 && b <= 0xFE ? 2 : 0, 0xA1, 0xFE);
            int sjis = ScoreSjis(dat);
            // Ties go to UTF8, then EUC over SJIS. For 41 E6 97 A5 E6 9C AC, utf8 scores 12 (two
            // full 3-byte sequences), sjis 10 and euc 4.
            if (utf8 >= sjis && utf8 >= euc)
            { return "UTF8"; }
            return euc >= sjis ? "EUC" : "SJIS";
        }

        // 先頭バイトから決まる長さの並びで、後続バイトが trailLo..trailHi に収まるものを数える
        static int ScoreMultiByte(byte[] dat, Func<byte, int> seqLen, byte trailLo, byte trailHi)
        {
            int score = 0;
            for (int i = 0; i < dat.Length; i++)
            {
                if (dat[i] < 0x80) { continue; }
                int len = seqLen(dat[i]);
                int n = 1;
                // Only a full run of lead plus in-range trail bytes scores, and the index then
                // jumps past it. A lead with length 0, or a cut-short run, scores nothing, and the
                // scan goes on at the next byte.
                while (len > 0 && n < len && i + n < dat.Length && dat[i + n] >= trailLo && dat[i + n] <= trailHi)
                { n++; }
                if (len > 0 && n == len)
                {
                    score += 2 * len;
                    i += len - 1;
                }
            }
            return score;
        }

        static int ScoreSjis(byte[] dat)
        {
            int score = 0;
            for (int i = 0; i < dat.Length; i++)
            {
                byte b = dat[i];
                if (b < 0x80) { continue; }
                if (b >= 0xA1 && b <= 0xDF)
                { score += 1; }
                else if (((b >= 0x81 && b <= 0x9F) || (b >= 0xE0 && b <= 0xFC)) && i + 1 < dat.Length
                    && dat[i + 1] >= 0x40 && dat[i + 1] <= 0xFC && dat[i + 1] != 0x7F)
                {
                    // Skipping the trail keeps it from being scored again as a lead or as kana.
                    score += 4;
                    i++;
                }
            }
            return score;
        }
    }
}
