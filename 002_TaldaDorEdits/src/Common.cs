/*
 * Joins all of the edits engine's pending error messages for one metafile index into a single
 * string, one message per line.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace TaldaDor.Edits
{
    public static class Common
    {
        /// <summary>
        /// The edits engine's error messages, one line each.
        /// </summary>
        public static string GetEngineErrors(int MetafileIndex)
        {
            int count = 0;
            APIWrapper.Edit_GetEngineErrorsCount(MetafileIndex, ref count);
            List<string> errors = new List<string>();
            // Indexes run from 1 to count; when count stays 0, the loop does not run and an empty
            // string is returned.
            for (int i = 1; i <= count; i++)
            {
                // Each message gets a fresh 1000-character buffer, and its capacity is passed as
                // the length so that the limit and the buffer agree.
                StringBuilder msg = new StringBuilder(1000);
                APIWrapper.Edit_GetEngineErrorByIndex(MetafileIndex, i, msg, msg.Capacity);
                errors.Add(msg.ToString());
            }
            return string.Join(Environment.NewLine, errors);
        }
    }
}
