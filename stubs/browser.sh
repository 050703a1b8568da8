#!/bin/sh
# Stand-in for the web browser, which is not rebuilt here. Under Mono, Process.Start of a URL runs
# a program whose path is FOLDER/URL, with FOLDER on PATH; start.sh puts this script there. It
# shows no page: it prints the URL it was asked to show and adds it to FOLDER/browser.log.
url="http://${0#*/http://}"
echo "browser stand-in: $url"
echo "$url" >> "${0%%/http://*}/browser.log"
