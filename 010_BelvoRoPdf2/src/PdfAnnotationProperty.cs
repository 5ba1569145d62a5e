/*
 * Describes one annotation attribute: its names, value type, unit, default text, writability and
 * the annotation kinds it belongs to. Instances do not change after construction. The static Find
 * searches PdfAnnotation.Table by name, and PdfShapeStyle uses it to filter style entries by
 * annotation kind.
 */
using System;
using System.Collections.Generic;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 注釈の属性の説明。どの種類の注釈に付くかも持つ。
    /// </summary>
    public sealed class PdfAnnotationProperty
    {
        private readonly PdfAnnotationKind[] mKinds;
        internal PdfAnnotationProperty(int id, string name, string japaneseName, Type type, string typeName,
            string unit, string defaultValue, PdfAnnotationKind[] kinds,
            bool canWrite, bool isCommon, string summary)
        {
            Id = id;
            Name = name;
            JapaneseName = japaneseName;
            Type = type;
            TypeName = typeName;
            Unit = unit;
            DefaultValue = defaultValue;
            // The array is kept as passed and is served through Kinds as a read-only list.
            mKinds = kinds;
            CanWrite = canWrite;
            IsCommon = isCommon;
            Summary = summary;
        }

        /// <summary>識別子。</summary>
        public int Id { get; private set; }

        /// <summary>英語名。</summary>
        public string Name { get; private set; }

        /// <summary>日本語名。</summary>
        public string JapaneseName { get; private set; }

        /// <summary>値の型。</summary>
        public Type Type { get; private set; }
        public string TypeName { get; private set; }

        /// <summary>値の単位。</summary>
        public string Unit { get; private set; }

        /// <summary>既定値。</summary>
        public string DefaultValue { get; private set; }

        /// <summary>この属性を使う注釈の種類。</summary>
        public IReadOnlyList<PdfAnnotationKind> Kinds { get { return mKinds; } }

        /// <summary>読み取り専用なら false。</summary>
        public bool CanWrite { get; private set; }

        /// <summary>共通属性なら true。</summary>
        public bool IsCommon { get; private set; }

        public string Summary { get; private set; }

        /// <summary>この属性が、指定した種類の注釈に付いていれば true。</summary>
        public bool AppliesTo(PdfAnnotationKind kind)
        {
            // This is a linear search over the kinds array, so an empty array makes every kind
            // return false.
            return Array.IndexOf(mKinds, kind) >= 0;
        }

        public override string ToString()
        {
            return Name + "（" + JapaneseName + "・" + TypeName + "）";
        }

        /// <summary>名前（英語か日本語）から探す。見つからなければ null。</summary>
        internal static PdfAnnotationProperty Find(string name)
        {
            if (name == null)
                return null;
            // Surrounding white space is ignored, so " linecolor " still finds a property named
            // LineColor.
            var trimmed = name.Trim();
            // English names compare ordinally and ignore case, while Japanese names must match
            // exactly. The first table entry that matches wins.
            foreach (var property in PdfAnnotation.Table)
                if (string.Equals(property.Name, trimmed, StringComparison.OrdinalIgnoreCase) ||
                    property.JapaneseName == trimmed)
                    return property;
            return null;
        }
    }
}
