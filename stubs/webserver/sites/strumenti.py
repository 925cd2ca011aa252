# Stand-in for the updates of the program's own site (www.program-site.example/download/; exec'd
# by webserver.py, which gives route, Response and the request's data_path). Aggiorna WinLucy
# (WinLucyUpdate.vb) compares versions.txt with the running version, then downloads
# setup-update.exe (an installed WinLucy: the Windows installer, here an empty placeholder file)
# or portable.zip (a portable WinLucy, whose data folder sits beside the exe) and hands it to
# update.exe, which unpacks the zip over the install folder. portable.zip is made from the
# files of data/www.program-site.example/download/portable/ at each request.

import io
import zipfile


@route("www.program-site.example", "/download/portable.zip")
def program_site_portable_zip(req):
    folder = req.data_path("download", "portable")
    buffer = io.BytesIO()
    with zipfile.ZipFile(buffer, "w", zipfile.ZIP_DEFLATED) as z:
        for root, _dirs, files in os.walk(folder):
            for name in sorted(files):
                full = os.path.join(root, name)
                z.write(full, os.path.relpath(full, folder))
    return Response(buffer.getvalue(), content_type="application/zip")
