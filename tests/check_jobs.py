"""Checks on Linux what the app's jobs rest on and the compile check does not see: the content
that MainPage and BelrenorShowPage read is in the package, and every event handler is hooked.
Run from the project's root: python3 tests/check_jobs.py"""
import os, re, sys
import xml.etree.ElementTree as ET

SRC = "src"
MSB = "{http://schemas.microsoft.com/developer/msbuild/2003}"
content = {c.get("Include").replace("\\", "/")
           for c in ET.parse(os.path.join(SRC, "Belrenor.vbproj")).getroot().iter(MSB + "Content")}
results = []

def check(ok, what):
    results.append(ok)
    if not ok:
        print("FAIL: " + what)

# The picture list shows "small", Save stores "Large"; the word list shows "word", Save stores "wav".
FOLDER = {"small": "Images", "Large": "Images", "wav": "WAV"}
for data, attrs in (("belrenor.xml", ("small", "Large")), ("sound.xml", ("word", "wav"))):
    check(data in content, "%s is not listed as Content" % data)
    items = list(ET.parse(os.path.join(SRC, data)).getroot().iter("Item"))
    check(len(items) > 0, "%s has no Item elements" % data)
    for n, item in enumerate(items):
        for a in attrs:
            check(bool(item.get(a)), "%s Item %d has no %s attribute" % (data, n, a))
            if a in FOLDER and item.get(a):
                path = "%s/%s" % (FOLDER[a], item.get(a))
                check(path in content and os.path.isfile(os.path.join(SRC, path)),
                      "%s Item %d names %s, which is not in the package" % (data, n, path))

# A handler without a Handles clause (or an event attribute in its XAML) never runs.
for vb, xaml in (("MainPage.vb", "MainPage.xaml"), ("BelrenorShowPage.xaml.vb", "BelrenorShowPage.xaml")):
    xaml_text = open(os.path.join(SRC, xaml), encoding="utf-8").read()
    for line in open(os.path.join(SRC, vb), encoding="utf-8"):
        m = re.search(r"Sub (\w+)\(sender As Object, e As \w+\)", line)
        if m:
            check(" Handles " in line or '"%s"' % m.group(1) in xaml_text,
                  "%s: %s is not hooked to any event" % (vb, m.group(1)))

print("%d passed, %d failed" % (results.count(True), results.count(False)))
sys.exit(1 if False in results else 0)
