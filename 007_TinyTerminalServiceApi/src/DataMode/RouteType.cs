/*
 * Names the terminal's screens and converts each one to and from a route path. The two extension
 * methods are exact inverses for every declared value, so a RouteType turned into a path and back
 * comes out unchanged. Loading is the fallback in both directions.
 */
namespace TinyTerminalServiceApi.DataMode
{
    public enum RouteType
    {
        //加载界面
        Loading,
        //首页
        Home,
        //读卡
        ReadCard,
        //捺印与查验
        Fingerprint,
        //智能签名
        Autograph,
        //小微网点平台界面
        MiniDiv,
        //Pdf
        Pdf,
        //服务评价界面
        ServiceEvaluation,
        //信息展示界面
        InfoShow,
        /// <summary>
        /// These four screens map to paths equal to their names.
        /// </summary>
        DocCamera,
        MobileCamera,
        IDContrast,
        SDKBinocularCameraIDContrast
    }

    public static class RouteTypeToString
    {
        public static string toString(this RouteType routeType)
        {
            switch (routeType)
            {
                case RouteType.Home: return "/";
                case RouteType.ReadCard: return "/ReadCard";
                case RouteType.Fingerprint: return "/Fingerprint";
                case RouteType.Autograph: return "/Autograph";
                case RouteType.MiniDiv: return "/MiniDiv";
                // The path is uppercase "/PDF" although the member is Pdf.
                case RouteType.Pdf: return "/PDF";
                case RouteType.ServiceEvaluation: return "/ServiceEvaluation";
                case RouteType.InfoShow: return "/InfoShow";
                case RouteType.DocCamera: return "/DocCamera";
                case RouteType.MobileCamera: return "/MobileCamera";
                case RouteType.IDContrast: return "/IDContrast";
                case RouteType.SDKBinocularCameraIDContrast: return "/SDKBinocularCameraIDContrast";

                // Loading falls through to the default, so it shares "/Loading" with any
                // undeclared integer value.
                case RouteType.Loading:
                default: return "/Loading";
            }
        }

        /// <summary>
        /// Matching is exact and case-sensitive: "/pdf", "/readcard", an unknown path or null all
        /// yield RouteType.Loading, while "/PDF" yields Pdf.
        /// </summary>
        public static RouteType ToRouteType(this string routeType)
        {
            switch (routeType)
            {
                case "/": return RouteType.Home;
                case "/ReadCard": return RouteType.ReadCard;
                case "/Fingerprint": return RouteType.Fingerprint;
                case "/Autograph": return RouteType.Autograph;
                case "/MiniDiv": return RouteType.MiniDiv;
                case "/PDF": return RouteType.Pdf;
                case "/ServiceEvaluation": return RouteType.ServiceEvaluation;
                case "/InfoShow": return RouteType.InfoShow;
                case "/DocCamera": return RouteType.DocCamera;
                case "/MobileCamera": return RouteType.MobileCamera;
                case "/IDContrast": return RouteType.IDContrast;
                case "/SDKBinocularCameraIDContrast": return RouteType.SDKBinocularCameraIDContrast;

                case "/Loading":
                default: return RouteType.Loading;
            }
        }
    }
}
