using System;

namespace NorreRo {
    public class ZALLAREX_Plugin {

        private string m_initParam;

        /// <summary>
        /// Always returns 0; the runtime info is stored unvalidated, so null is kept as is.
        /// </summary>
        public int OnInitialize(string runtime_info) {
            Console.WriteLine(runtime_info);
            this.m_initParam = runtime_info;

            return 0;
        }

        /// <summary>
        /// Returns null until OnInitialize has run, since m_initParam starts unset.
        /// </summary>
        public string QueryCommand() {
            return this.m_initParam;
        }
    }
}
