/*
 * Keeps a thread-safe snapshot of a document's encryption state and exposes it through read-only
 * properties. The snapshot is filled from the dictionary the core returns under "security". Every
 * property read first checks that the owning document is still open, then copies one field under a
 * single lock, so a read cannot interleave with Load. Encrypt and Decrypt send a command through
 * the document, then Apply reloads the snapshot from the reply and passes the reply's modified
 * flag back to the document. Permission flags travel to and from the core as lists of names,
 * mapped both ways through one table.
 */
using System;
using System.Collections.Generic;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 文書の暗号化の状態と権限を扱う係。利用者パスワードで開いたのか所有者パスワードで開いたのかの区別もできます。
    /// </summary>
    public sealed class PdfSecurity
    {
        internal PdfSecurity(PdfDocument document, Dictionary<string, object> security)
        {
            mDocument = document;
            // State is loaded from the passed dictionary during construction, so the properties
            // never show default values to a caller.
            Load(security);
        }

        /// <summary>
        /// 本文のファイルが暗号化されているかどうか。
        /// </summary>
        public bool IsEncrypted { get { return Read(() => mEncrypted); } }
        /// <summary>
        /// 暗号化に使われている方式。
        /// </summary>
        public PdfEncryptionMethod Method { get { return Read(() => mMethod); } }
        /// <summary>
        /// 鍵の長さ（ビット）。
        /// </summary>
        public int KeyLength { get { return Read(() => mKeyLength); } }
        /// <summary>
        /// 暗号化のしかたの版。
        /// </summary>
        public int Revision { get { return Read(() => mRevision); } }
        /// <summary>
        /// この文書をどちらのパスワードで開いたか。
        /// </summary>
        public PdfPasswordKind OpenedWith { get { return Read(() => mOpenedWith); } }
        /// <summary>
        /// 著者が決めた権限（暗号化のときに指定した権限）。
        /// </summary>
        public PdfPermissions Permissions { get { return Read(() => mPermissions); } }
        /// <summary>
        /// 文書配下のメタデータ用の文字列も暗号化されているかどうか。
        /// </summary>
        public bool EncryptMetadata { get { return Read(() => mEncryptMetadata); } }
        /// <summary>
        /// 暗号化の変更がまだ反映されていないかどうか。
        /// </summary>
        public bool IsChangePending { get { return Read(() => mChangePending); } }

        /// <summary>
        /// この文書を開いた所で許されている権限か。
        /// </summary>
        /// <param name="permissions">確かめる権限。</param>
        public bool IsAllowed(PdfPermissions permissions)
        {
            // Every requested bit must be present in mAllowed, not just one of them. Asking for
            // Print|Copy when only Print is allowed gives (Print & (Print|Copy)) == Print, which
            // is not Print|Copy, so the result is false. Passing PdfPermissions.None always
            // returns true, because zero masked with anything is zero.
            return (Read(() => mAllowed) & permissions) == permissions;
        }

        /// <summary>
        /// 文書を暗号化して権限を設定します。
        /// </summary>
        /// <param name="userPassword">利用者パスワード。空で開ける文書にしたい場合は null・空にできます。</param>
        /// <param name="ownerPassword">所有者パスワード（null・空にできません。空だと、誰でも所有者として開けて、権限が効きません）。</param>
        /// <param name="permissions">許可したい権限。既定値は「すべて許可」です。</param>
        public void Encrypt(string userPassword, string ownerPassword,
            PdfPermissions permissions = PdfPermissions.All)
        {
            if (string.IsNullOrEmpty(ownerPassword))
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "所有者パスワードは空にできません（空だと、誰でも所有者として開けて、権限が効きません）。");
            }
            // Rejects any value with a bit set above the lowest eight; for example
            // (PdfPermissions)0x100 throws and reports 256 in the message. A bit inside that range
            // that no NameTable entry covers passes this check but is left out by Names.
            if ((permissions & (PdfPermissions)(~0xFF)) != 0)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "権限が正しくありません。指定された値 [" + ((int)permissions) + "]");
            }
            // A null user password is sent as an empty string. Permissions go out as a list of
            // name strings rather than the numeric value.
            var args = new JsonArgs()
                .Add("user_password", userPassword ?? "")
                .Add("owner_password", ownerPassword)
                .Add("permissions", Names(permissions));
            // Apply replaces every field from the reply, so after this returns the properties show
            // the core's view, including IsChangePending, rather than the arguments just sent.
            Apply(mDocument.CallDoc("encrypt", args));
        }

        /// <summary>
        /// 暗号化を外します。
        /// </summary>
        public void Decrypt()
        {
            // No arguments are sent; as with Encrypt, the new state comes only from the reply.
            Apply(mDocument.CallDoc("decrypt", new JsonArgs()));
        }

        /// <summary>
        /// この文書の暗号化の状態を文字にして返します。
        /// </summary>
        public override string ToString()
        {
            // Goes through the properties, so each value passes the closed-document check and
            // takes the lock separately. Any Method other than Aes prints as RC4.
            if (!IsEncrypted) { return "暗号化なし"; }
            return string.Format("{0} {1} ビット（R{2}）・{3}で開いた",
                Method == PdfEncryptionMethod.Aes ? "AES" : "RC4", KeyLength, Revision,
                OpenedWith == PdfPasswordKind.Owner ? "所有者パスワード" : "利用者パスワード");
        }

        private void Apply(Dictionary<string, object> r)
        {
            // Json.Dict takes the nested security object out of the reply, and the document's
            // modified flag is set from the same reply, so both change together after each
            // command.
            Load(Json.Dict(r, "security"));
            mDocument.SetModified(Json.Bool(r, "modified"));
        }

        /// <summary>
        /// Overwrites every field under the lock, so a property read sees either the old or the new
        /// value of its field, never a partial write. Unknown strings map to None: a method of
        /// "des" gives PdfEncryptionMethod.None, and an opened_with other than "owner" or "user"
        /// gives PdfPasswordKind.None.
        /// </summary>
        internal void Load(Dictionary<string, object> s)
        {
            lock (mSync)
            {
                mEncrypted = Json.Bool(s, "encrypted");
                switch (Json.String(s, "method"))
                {
                    case "rc4": mMethod = PdfEncryptionMethod.Rc4; break;
                    case "aes": mMethod = PdfEncryptionMethod.Aes; break;
                    default: mMethod = PdfEncryptionMethod.None; break;
                }
                // Numbers arrive as long through Json.Long and are narrowed to int by a cast.
                mKeyLength = (int)Json.Long(s, "key_bits");
                mRevision = (int)Json.Long(s, "revision");
                switch (Json.String(s, "opened_with"))
                {
                    case "owner": mOpenedWith = PdfPasswordKind.Owner; break;
                    case "user": mOpenedWith = PdfPasswordKind.User; break;
                    default: mOpenedWith = PdfPasswordKind.None; break;
                }
                // mPermissions holds what the author set when encrypting. mAllowed holds what the
                // password used to open grants, and only mAllowed is consulted by IsAllowed.
                mPermissions = FromNames(Json.List(s, "permissions"));
                mAllowed = FromNames(Json.List(s, "allowed"));
                mEncryptMetadata = Json.Bool(s, "encrypt_metadata");
                // Only the presence of a pending string matters and its content is not kept, so
                // any non-null value, even an empty string, counts as pending.
                mChangePending = Json.String(s, "pending") != null;
            }
        }

        /// <summary>
        /// ThrowIfClosed runs before the lock is taken, so a closed document fails without touching
        /// the state. The delegate runs inside the lock, so it cannot interleave with Load.
        /// </summary>
        private T Read<T>(Func<T> get)
        {
            mDocument.ThrowIfClosed();
            lock (mSync)
            {
                return get();
            }
        }

        /// <summary>
        /// Entry order sets the order of names sent by Names. Matching is by exact, case-sensitive
        /// string, so a reply name "Print" maps to nothing.
        /// </summary>
        private static readonly KeyValuePair<PdfPermissions, string>[] NameTable =
        {
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.Print, "print"),
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.Modify, "modify"),
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.Copy, "copy"),
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.Annotate, "annotate"),
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.FillForms, "fill_forms"),
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.Accessibility, "accessibility"),
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.Assemble, "assemble"),
            new KeyValuePair<PdfPermissions, string>(PdfPermissions.PrintHighQuality, "print_high"),
        };

        private static List<string> Names(PdfPermissions permissions)
        {
            var result = new List<string>();
            foreach (var pair in NameTable)
            {
                // Walks the table in order and adds a name whenever the AND is nonzero; for
                // example, Print|Copy yields ["print", "copy"].
                if ((permissions & pair.Key) != 0) { result.Add(pair.Value); }
            }
            return result;
        }

        private static PdfPermissions FromNames(List<object> names)
        {
            PdfPermissions result = PdfPermissions.None;
            foreach (object n in names)
            {
                foreach (var pair in NameTable)
                {
                    // n as string turns non-string items into null, which matches no entry, so
                    // numbers or nulls in the list are skipped. Unknown names are skipped too, and
                    // a repeated name just ORs the same flag in again.
                    if (pair.Value == n as string) { result |= pair.Key; }
                }
            }
            return result;
        }

        private readonly PdfDocument mDocument;
        private readonly object mSync = new object();
        private bool mEncrypted;
        private PdfEncryptionMethod mMethod;
        private int mKeyLength;
        private int mRevision;
        private PdfPasswordKind mOpenedWith;
        private PdfPermissions mPermissions;
        private PdfPermissions mAllowed;
        private bool mEncryptMetadata;
        private bool mChangePending;
    }
}
