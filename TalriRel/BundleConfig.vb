Imports System.Web
Imports System.Web.Optimization
Imports System.Web.UI

Public Class BundleConfig
    Public Shared Sub RegisterBundles(ByVal bundles As BundleCollection)
        ' Each path is added to the "~/jscript" bundle in the listed order; jQuery is listed first
        ' because the jQuery plugins later in this bundle, such as bootstrap-notify, expect it to
        ' be loaded before they run.
        bundles.Add(New ScriptBundle("~/jscript").Include(
                    "~/plugins/jquery/jquery.js",
                    "~/JS/RoboHelp_CSH.js",
                    "~/JS/searchablelist/sol-2.0.2.js",
                    "~/JS/date.js",
                    "~/JS/WebServiceCalls.js",
                    "~/JS/Utility.js",
                    "~/JS/Network.js",
                    "~/JS/menu.js",
                    "~/JS/HelpDesk.js",
                    "~/JS/vue/vue.js",
                    "~/JS/vue/vue-resource.js",
                    "~/JS/inc_code.js",
                    "~/JS/service-q.js",
                     "~/JS/ProductBasicInfo.js",
                     "~/JS/cal/cal.js",
                     "~/JS/Exchange.js",
                     "~/JS/Lync.js",
                     "~/JS/vps-states.js",
                   "~/JS/Duo/Duo-Web-v2.js",
                    "~/JS/pages/ui/notifications.js",
                    "~/plugins/bootstrap-notify/bootstrap-notify.js",
            "~/JS/functions.js"))

        ' The Bootstrap scripts and jQuery plugins in this bundle need jQuery from "~/jscript", so
        ' pages must render this bundle after that one; otherwise these scripts fail when they
        ' load.
        bundles.Add(New ScriptBundle("~/jscriptatend").Include(
                  "~/plugins/bootstrap/js/bootstrap.js",
                  "~/plugins/jquery-slimscroll/jquery.slimscroll.js",
                  "~/plugins/node-waves/waves.js",
                  "~/plugins/jquery-countto/jquery.countTo.js",
                  "~/plugins/raphael/raphael.js",
                  "~/plugins/morrisjs/morris.js",
                  "~/plugins/nestable/jquery.nestable.js",
                  "~/plugins/chartjs/Chart.js",
                  "~/plugins/chartjs/Chart.bundle.js",
                   "~/plugins/bootstrap-select/js/bootstrap-select.js",
                   "~/plugins/bootstrap-fileupload/js/bootstrap-fileupload.js",
                   "~/JS/Master_Ready.js",
                   "~/JS/admin.js",
                   "~/plugins/jquery-ui-1.13.2/jquery-ui.js",
                   "~/JS/jquery-cookie 1.4.1/jquery.cookie.js",
                   "~/JS/adal.js"))

        ' Style files cascade in the listed order, so the theme and site sheets placed after
        ' Bootstrap and the plugin CSS win over earlier rules of equal specificity; moving a file
        ' changes which rules apply.
        bundles.Add(New StyleBundle("~/allcss").Include(
                "~/css/google/material-icons.css",
                 "~/plugins/jquery-ui-1.13.2/jquery-ui.css",
                "~/plugins/bootstrap/css/bootstrap.css",
                "~/plugins/node-waves/waves.css",
                "~/plugins/animate-css/animate.css",
                "~/plugins/morrisjs/morris.css",
                "~/plugins/nestable/jquery-nestable.css",
                "~/plugins/bootstrap-select/css/bootstrap-select.css",
                "~/css/materialize.css",
                "~/css/font-glyphs.css",
                "~/css/Style.css",
                "~/css/menu.css",
                "~/css/themes/all-themes.css",
                "~/css/themes/custom-themes.css",
                 "~/css/Calendar.css",
                  "~/JS/cal/cal.css"
                ))

        ' Forces bundling and minification on even when debug compilation is enabled, so pages get
        ' one combined, minified file per bundle instead of one tag for each file.
        BundleTable.EnableOptimizations = True

    End Sub
End Class
