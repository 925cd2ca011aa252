# Stand-in for the updates of the program's own site (www.program-site.example/download/; exec'd
# by webserver.py, which gives route, Response and the request's data_path). Aggiorna WinLucy
# (WinLucyUpdate.vb) compares versions.txt with the running version, then downloads
# setup-update.exe (an installed WinLucy: the Windows installer, here an empty placeholder file)
# or portable.zip (a portable WinLucy, whose data folder sits beside the exe) and hands it to
# update.exe, which unpacks the zip over the install folder. portable.zip is made from the
# files of data/www.program-site.example/download/portable/ at each request.

@route("www.program-site.example", "/download/portable.zip")
def program_site_portable_zip(req):
    return Response(zip_of_folder(req.data_path("download", "portable")), content_type="application/zip")
