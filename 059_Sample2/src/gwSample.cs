/*
 * Static fields shared across the process: one csAgora instance, created at type initialization,
 * plus two session strings.
 */
using System.Windows.Forms;
using Agora.Gateway;

namespace Sample2
{
    public sealed class gwSample
    {
        public static csAgora oAgora = new csAgora(); // Agoraゲートウェイ

        public static string SessionID; // セッションＩＤ
        public static string BusinessUnit; // 業務区分
    }
}
