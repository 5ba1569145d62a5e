namespace Library
{
    /// <summary>
    /// 処理の中断要求を伝えるクラス
    /// </summary>
    public class Cancel
    {
        private volatile bool mRequest;

        /// <summary>
        /// 中断要求（真: 中断する）
        /// </summary>
        public bool Request
        {
            get => mRequest;
            set => mRequest = value;
        }
    }
}
